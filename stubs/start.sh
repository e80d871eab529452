#!/usr/bin/env bash
# Starts the program against the stand-ins: builds it, the device stand-in and the serial shim,
# starts the device stand-in, then the program with the shim preloaded. Arguments are passed on
# to the program. Control the device stand-in by appending lines to $RUN/device-control (see
# stubs/Device/Device.vb); it logs the commands it receives to $RUN/device.log.
set -eu
cd "$(dirname "$0")/.."
RUN=${RUN:-/tmp/c4000}
mkdir -p "$RUN"
dotnet build src -v q -nologo
dotnet build stubs/Device -v q -nologo
gcc -shared -fPIC -o stubs/serialshim.so stubs/serialshim.c -ldl

: > "$RUN/device-control"
tail -f "$RUN/device-control" | mono stubs/Device/bin/Debug/net48/C4000Device.exe > "$RUN/device.log" &
DEVICE=$!
trap 'kill $DEVICE 2>/dev/null; rm -f "${TMPDIR:-/tmp}/c4000-usb/$DEVICE"' EXIT
sleep 1

export MONO_IOMAP=all
LD_PRELOAD="$PWD/stubs/serialshim.so" mono src/bin/Debug/net48/C4000Utility.exe "$@"
