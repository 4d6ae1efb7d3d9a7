#!/bin/bash
# Starts the program with its stand-ins (README). Settings, from the environment: DISPLAY (without one,
# an Xvfb display with openbox is started), STUBS_LOG (the stand-ins' log), WEB_STANDIN_PORT,
# RESERVAS_FILE (the web stand-in's reservations).
set -e
ROOT=$(cd "$(dirname "$0")" && pwd)
OUT=$ROOT/src/bin/Debug/net48
STUBS=$ROOT/stubs
[ -f "$OUT/reservaspractica.exe" ] || dotnet build "$ROOT/reservaspractica.slnx" -v q -nologo
# The stand-ins, where the program looks for them.
mkdir -p /WINDOWS/system32
cp "$STUBS/windows/bin/Debug/net48/windows.exe" /WINDOWS/system32/cmd.exe
cp "$STUBS/windows/bin/Debug/net48/windows.exe" "$OUT/AnyDesk.exe"
# Mono runs a managed program found on PATH by its bare name, so rundll32.exe sits in the working folder.
install -m 755 "$STUBS/windows/bin/Debug/net48/windows.exe" "$OUT/rundll32.exe"
cp "$STUBS"/webkit/bin/Debug/net48/{webkit.exe,mono-webkit.dll} "$OUT/"
export PATH=$OUT:$PATH MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit
export STUBS_LOG=${STUBS_LOG:-$ROOT/stubs.log} WEB_STANDIN_PORT=${WEB_STANDIN_PORT:-8089}
export RESERVAS_FILE=${RESERVAS_FILE:-$STUBS/web/reservas.txt}
export WEB_STANDIN_URL=http://127.0.0.1:$WEB_STANDIN_PORT/
STARTED=()
trap 'kill "${STARTED[@]}" 2>/dev/null' EXIT
if [ -z "$DISPLAY" ]; then
  export DISPLAY=:77
  Xvfb $DISPLAY -screen 0 1280x1024x24 & STARTED+=($!)
  sleep 1
  openbox & STARTED+=($!)
fi
mono "$STUBS/web/bin/Debug/net48/web.exe" & STARTED+=($!)
cd "$OUT" && mono reservaspractica.exe
