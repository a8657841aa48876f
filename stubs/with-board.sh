#!/usr/bin/env bash
# Runs a command with the board stand-in on a pty: builds the modem-line shim, the stand-in and the
# launcher (which builds the program), starts Xvfb when there is no display, and joins the stand-in
# (Board.exe) to a pty linked as $BOARD_PORT with socat. The command runs with the shim preloaded,
# MONO_IOMAP=all and the fonts of fonts.conf; the stand-in's log of the commands it carried out is
# written to $BOARD_LOG.
# Usage: bash stubs/with-board.sh COMMAND [ARGS...]
set -eu
here=$(cd "$(dirname "$0")" && pwd)
export BOARD_PORT=${BOARD_PORT:-/dev/ttyUSB9}
export BOARD_LOG=${BOARD_LOG:-$here/bin/board.log}
mkdir -p "$here/bin"
gcc -shared -fPIC -O2 -o "$here/bin/modemshim.so" "$here/modemshim.c" -ldl
dotnet build -nologo -v q "$here/Board/Board.vbproj"
dotnet build -nologo -v q "$here/Launcher/Launcher.vbproj"
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
if [ -z "${DISPLAY:-}" ]; then
    Xvfb :97 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
    pids+=($!)
    export DISPLAY=:97
fi
socat pty,link="$BOARD_PORT",rawer,echo=0 EXEC:"mono $here/Board/bin/Debug/net48/Board.exe $BOARD_PORT" 2>"$BOARD_LOG" &
pids+=($!)
for _ in $(seq 50); do [ -e "$BOARD_PORT" ] && grep -q "board ready" "$BOARD_LOG" && break; sleep 0.2; done
export LD_PRELOAD="$here/bin/modemshim.so" MONO_IOMAP=all FONTCONFIG_FILE="$here/fonts.conf"
"$@"
