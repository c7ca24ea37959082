#!/bin/bash
# start.sh - runs TGDView against GaugeStub, the stand-in for the gauge display unit (no real device):
# builds the pty shim, links a socat pty pair (program end /dev/ttyUSB90, stub end stubs/bin/gauge-pty),
# starts the stand-in with the given models (default TG102C CCTG200 TG301C), then runs the program
# (under xvfb-run when $DISPLAY is empty) and stops socat and the stand-in when it ends.
# Usage: stubs/start.sh [model1 [model2 [model3]]]   (needs root for /dev/ttyUSB90)
# In the program pick /dev/ttyUSB90 as 機器No.1 under "Viewer設定" (it is remembered). The stand-in
# logs every line to stubs/bin/gaugestub.log. TGDVIEW_EXE overrides the program path.
set -e
ROOT=$(cd "$(dirname "$0")/.." && pwd); S=$ROOT/stubs; B=$S/bin
APP=${TGDVIEW_EXE:-$ROOT/TGDView/src/bin/Debug/net48/TGDView.exe}
STUB=$S/GaugeStub/bin/Debug/net48/GaugeStub.exe
PORT=/dev/ttyUSB90; DEV=$B/gauge-pty; LOG=$B/gaugestub.log
[ $# -gt 0 ] || set -- TG102C CCTG200 TG301C
mkdir -p "$B"
gcc -shared -fPIC -o "$B/ptyshim.so" "$S/ptyshim.c" -ldl
[ -f "$STUB" ] || dotnet build "$S/GaugeStub" -v q -nologo
[ -f "$APP" ] || dotnet build "$ROOT/TGDView/src" -v q -nologo
export LANG=C MONO_IOMAP=all
rm -f "$PORT" "$DEV"
socat pty,raw,echo=0,link=$PORT pty,raw,echo=0,link=$DEV & SOCAT=$!
cleanup() { kill $STUBPID $SOCAT 2>/dev/null; wait 2>/dev/null; true; }
trap cleanup EXIT; trap 'exit 130' INT TERM
for i in $(seq 50); do [ -e "$PORT" ] && [ -e "$DEV" ] && break; sleep 0.1; done
LD_PRELOAD=$B/ptyshim.so mono "$STUB" "$DEV" "$@" > "$LOG" 2>&1 & STUBPID=$!
for i in $(seq 100); do grep -q '^# GaugeStub on' "$LOG" 2>/dev/null && break; sleep 0.1; done
echo "GaugeStub ($*) on $PORT, log: $LOG"
RUN=(env LD_PRELOAD="$B/ptyshim.so" mono "$APP")
if [ -z "$DISPLAY" ]; then xvfb-run -a "${RUN[@]}"; else "${RUN[@]}"; fi
