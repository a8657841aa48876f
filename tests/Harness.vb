''' <summary>
''' Test helpers. Every frmMain is loaded as the program loads it, on one UI thread of the tests'
''' own with the serial event pump running. Message boxes and the file dialog are modal, so a timer
''' on that thread answers them: it records each message, answers Yes to a Yes/No question, and
''' cancels a file dialog, which leaves the FileName that the test set. No form is ever closed: its
''' FormClosed handler ends the process.
''' </summary>
Public Class Harness
    Private Shared UiForm As Form
    Private Shared ReadOnly Messages As New List(Of String)
    Public Shared ReadOnly BoardPort As String = Environment.GetEnvironmentVariable("BOARD_PORT")
    Public ReadOnly Form As frmMain

    ''' <summary>Loads a new frmMain, as the program starts.</summary>
    Public Sub New()
        SyncLock Messages
            If UiForm Is Nothing Then StartUiThread()
        End SyncLock
        Form = OnUi(UiForm, Function()
                                HideOthers(Nothing)
                                Dim Loaded As New frmMain()
                                Loaded.Show()
                                Return Loaded
                            End Function)
    End Sub

    ''' <summary>Shows this form alone, as the program has one window (closing one would end the tests).</summary>
    Public Sub Activate()
        Ui(Sub()
               HideOthers(Form)
               Form.Show()
           End Sub)
    End Sub

    Private Shared Sub HideOthers(ByVal shown As Form)
        For Each Other As frmMain In Application.OpenForms.OfType(Of frmMain).ToArray()
            ' A hidden form's 100 ms timer would still run its DoEvents inside every wait of the shown one.
            Timer100ms(Other).Enabled = Other Is shown
            If Other IsNot shown Then Other.Hide()
        Next
    End Sub

    Private Shared Sub StartUiThread()
        EventPump.Start()
        Dim Ready As New ManualResetEvent(False)
        Dim UiThread As New Thread(Sub()
                                       Dim Answer As New Windows.Forms.Timer With {.Interval = 50}
                                       AddHandler Answer.Tick, AddressOf AnswerDialogs
                                       Answer.Start()
                                       UiForm = New Form()
                                       Dim Handle As IntPtr = UiForm.Handle
                                       Ready.Set()
                                       Application.Run()
                                   End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        Ready.WaitOne()
    End Sub

    Private Shared Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If TypeOf Dialog Is frmMain OrElse Dialog Is UiForm OrElse Not Dialog.Visible Then Continue For
            Dim Text As FieldInfo = Dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If Text Is Nothing Then
                Dialog.DialogResult = DialogResult.Cancel
                Continue For
            End If
            SyncLock Messages
                Messages.Add(Text.GetValue(Dialog))
            End SyncLock
            Dim Buttons As MessageBoxButtons = Dialog.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)
            Dialog.DialogResult = If(Buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
        Next
    End Sub

    ''' <summary>The messages shown since the last call.</summary>
    Public Shared Function TakeMessages() As String()
        SyncLock Messages
            Dim Taken As String() = Messages.ToArray()
            Messages.Clear()
            Return Taken
        End SyncLock
    End Function

    ''' <summary>Runs work on the form's thread and returns when it is done.</summary>
    Public Sub Ui(ByVal work As Action)
        OnUi(Form, work)
    End Sub

    Public Function Ui(Of T)(ByVal work As Func(Of T)) As T
        Return OnUi(Form, work)
    End Function

    ''' <summary>
    ''' Invokes work on the UI thread, as from its message loop. Mono also runs a queued call inside
    ''' the DoEvents of tmr100ms's Tick, and it does not tick a timer again while its Tick runs: a job
    ''' started there would wait without its time limit, so such a call is queued again. A job still
    ''' busy after two minutes (one of the program's waits with no limit got no reply) fails its test
    ''' instead of holding up the whole run.
    ''' </summary>
    Private Shared Function OnUi(ByVal target As Control, ByVal work As [Delegate]) As Object
        Dim Result As Object() = Nothing
        Do
            Dim Pending As IAsyncResult = target.BeginInvoke(New Func(Of Object())(Function() If(Ticking(), Nothing, {work.DynamicInvoke()})))
            If Not Pending.AsyncWaitHandle.WaitOne(TimeSpan.FromMinutes(2)) Then
                Throw New TimeoutException("The form's thread is still busy after two minutes.")
            End If
            Try
                Result = target.EndInvoke(Pending)
            Catch ex As TargetInvocationException
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        Loop While Result Is Nothing
        Return Result(0)
    End Function

    Private Shared ReadOnly TimerBusy As FieldInfo = GetType(Windows.Forms.Timer).GetField("Busy", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private Shared ReadOnly Tmr100msField As FieldInfo = GetType(frmMain).GetField("_tmr100ms", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared Function Ticking() As Boolean
        Return Application.OpenForms.OfType(Of frmMain).Any(Function(f) TimerBusy.GetValue(Timer100ms(f)))
    End Function

    Private Shared Function Timer100ms(ByVal form As frmMain) As Windows.Forms.Timer
        Return Tmr100msField.GetValue(form)
    End Function

    Public Function Field(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Sub Invoke(ByVal method As String, ByVal ParamArray args As Object())
        Ui(Sub() GetType(frmMain).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Form, args))
    End Sub

    ''' <summary>The texts of boxes 0 to last of a box array such as txtBoxArray.</summary>
    Public Function Texts(ByVal boxes As String, Optional ByVal last As Integer = -1) As String()
        Dim Array As TextBox() = Field(boxes)
        Return Ui(Function() Array.Take(If(last < 0, Array.Length, last + 1)).Select(Function(b) If(b Is Nothing, Nothing, b.Text)).ToArray())
    End Function

    Public Sub SetTexts(ByVal boxes As String, ByVal ParamArray texts As String())
        Dim Array As TextBox() = Field(boxes)
        Ui(Sub()
               For i As Integer = 0 To texts.Length - 1
                   Array(i).Text = texts(i)
               Next
           End Sub)
    End Sub

    Public Function Control(Of T As Control)(ByVal name As String) As T
        Return Form.Controls.Find(name, True).Single()
    End Function

    Public Function Text(ByVal name As String) As String
        Return Ui(Function() Control(Of Control)(name).Text)
    End Function

    Public Sub SetText(ByVal name As String, ByVal value As String)
        Ui(Sub() Control(Of Control)(name).Text = value)
    End Sub

    ''' <summary>Chooses a port in "Avail Comm Ports", as the user does.</summary>
    Public Sub ChoosePort(ByVal port As String)
        Ui(Sub() Control(Of ComboBox)("cmbPort").SelectedItem = port)
    End Sub

    ''' <summary>Closes the form's port, so that it reads no more of the board's replies.</summary>
    Public Sub ClosePort()
        Dim Port As IO.Ports.SerialPort = Field("_SerialPort1")
        Ui(Sub() Port.Close())
    End Sub

    ''' <summary>Sends bytes to the board straight through the form's port, to set the board's state up.</summary>
    Public Sub Send(ByVal ParamArray bytes As Byte())
        Dim Port As IO.Ports.SerialPort = Field("_SerialPort1")
        Ui(Sub()
               If Not Port.IsOpen Then Port.Open()
               Port.Write(bytes, 0, bytes.Length)
           End Sub)
        Thread.Sleep(100)
    End Sub

    ''' <summary>The board stand-in's log: one line per command it carried out.</summary>
    Public Shared Function BoardLog() As String()
        Using Reader As New StreamReader(New FileStream(Environment.GetEnvironmentVariable("BOARD_LOG"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return Reader.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>Raises the button's Click event, as a click does, on the form's thread.</summary>
    Public Sub Click(ByVal name As String)
        Dim Button As Control = Control(Of Control)(name)
        Ui(Sub()
               ' A user clicks a form that has finished painting.
               Application.DoEvents()
               GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Button, {EventArgs.Empty})
           End Sub)
    End Sub

    ''' <summary>Moves a scroll bar to value as the bar does: Scroll with the new value first, then Value.</summary>
    Public Sub Scroll(ByVal name As String, ByVal value As Integer)
        Dim Bar As ScrollBar = Control(Of ScrollBar)(name)
        Ui(Sub()
               GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Bar, {New ScrollEventArgs(ScrollEventType.ThumbPosition, value)})
               Bar.Value = value
           End Sub)
    End Sub
End Class
