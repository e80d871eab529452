#!/usr/bin/env bash
# Starts the program against the stand-ins: builds it, the device and installer stand-ins and the
# serial shim, registers the manual and the utility as their installers would, starts the update
# server stand-in on 127.0.0.1:$PORT and the device stand-in, then the program with the shim
# preloaded, pointed at that server. The program runs through $RUN/C4000Utility, a copy of the
# Mono runtime named after it, so that its process name is the one its check for a second start
# looks for. Further arguments are passed on to the program. Control the device stand-in by
# appending lines to $RUN/device-control (see stubs/Device/Device.vb); it logs the commands it
# receives to $RUN/device.log, the installer stand-in to /tmp/c4000-installer.log.
set -eu
cd "$(dirname "$0")/.."
RUN=${RUN:-/tmp/c4000}
PORT=${PORT:-8765}
mkdir -p "$RUN"
dotnet build src -v q -nologo
dotnet build stubs/Device -v q -nologo
dotnet build stubs/Installer -v q -nologo
gcc -shared -fPIC -o stubs/serialshim.so stubs/serialshim.c -ldl
cp -f "$(readlink -f "$(command -v mono)")" "$RUN/C4000Utility"

: > "$RUN/device-control"
tail -f "$RUN/device-control" | mono stubs/Device/bin/Debug/net48/C4000Device.exe > "$RUN/device.log" &
DEVICE=$!
INSTALLER=$PWD/stubs/Installer/bin/Debug/net48/C4000Installer.exe
mono "$INSTALLER" /register Utility 1.00.00 en "$PWD/src/bin/Debug/net48"
mono "$INSTALLER" /register "C-4000 Manual" 1.00 en "$PWD/src/bin/Debug/net48"
bash stubs/UpdateServer/serve.sh "$RUN/www" "$PORT" "$INSTALLER" > "$RUN/server.log" 2>&1 &
SERVER=$!
trap 'kill $DEVICE $SERVER 2>/dev/null; rm -f "${TMPDIR:-/tmp}/c4000-usb/$DEVICE"' EXIT
sleep 1

export MONO_IOMAP=all
LD_PRELOAD="$PWD/stubs/serialshim.so" "$RUN/C4000Utility" src/bin/Debug/net48/C4000Utility.exe \
  /UpInfo=http://127.0.0.1:$PORT /UpFolder=SoftwareUpdate/C4000 "$@"
