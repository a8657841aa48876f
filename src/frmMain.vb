' Partial Windows Forms definition of the main form, holding its designer-declared controls, an
' ANSI import of the Win32 user-name call, and the form-wide state fields. These fields cover port
' lists, control arrays, receive buffers, flags and a large byte buffer, and are shared by the
' rest of the class. Disposal releases the designer's component container before the base form's
' own cleanup.
Option Strict On
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Linearbtn As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnVGNRead As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PanelVGN As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label

#Region "DataMembers"

    ''' <summary>
    ''' The caller passes a preallocated String buffer and its size by reference; the call writes
    ''' the name into the buffer, updates nsize, and returns nonzero on success.
    ''' </summary>
    Declare Function GetUserName Lib "advapi32.dll" _
                         Alias "GetUserNameA" (ByVal lpBuffer As String, _
                         ByRef nsize As Integer) As Integer


    Dim myPort As Array  'COM Ports detected on system
    Dim lblArray() As Label
    Dim lblArray1() As Label
    Dim lblFPGAArray() As Label
    Dim lblGammaArray() As Label
    Dim lblVGNArray() As Label
    Dim txtBoxVGNArray() As TextBox
    Dim txtBoxArray() As TextBox
    Dim txtBoxArray1() As TextBox
    Dim txtBoxFPGAArray() As TextBox
    Dim txtBoxGammaArray() As TextBox
    ''' <summary>
    ''' VB array bounds are upper indices, so this holds seven bytes, indexed 0 through 6.
    ''' </summary>
    Dim RxArray(6) As Byte
    Dim RxString As String
    Private ExpectedByteCount As Integer
    Private DUT As String
    Private DUTRegistersCount As Integer
    Private RegistersCount As Integer
    Private OKtoChangeMon As Boolean
    Dim SerialTransmissionFlag As Boolean
    Dim ScanDirection As Integer
    Dim FlagFailCodeEntered As Boolean
    Dim LotCheckFlag As Boolean = False
    Dim lastcolor As Boolean
    Dim DeviceSerialMode As String = "I"    'value of I means interupt driven.  Any other value means polling
    Dim defaultFailcode As String = ""
    Private RevNo As String
    ''' <summary>
    ''' The declared bound of 131072 gives 131073 bytes, indexed 0 through 131072.
    ''' </summary>
    Public mem(131072) As Byte 'holds the eeprom addresses
    Dim linear As Byte
    Private TestTheI2C As Boolean = False
    Dim MEM_START As Long
    Dim MEM_END As Long
    Private _100msCounter As Integer

    Private AccessingSerialPort As Boolean

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the components
        ' throws, and components are released only on explicit disposal, not during finalization.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
