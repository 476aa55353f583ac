#!/usr/bin/env bash
# Builds the viewer and the sensor stand-in, starts the stand-in on /dev/ttyS99 and the viewer
# against it, on $DISPLAY (on a new Xvfb display when none is set).
set -e
cd "$(dirname "$0")"
dotnet build src/App.vbproj -c Release -v q -nologo
dotnet build stubs/sensor/Sensor.vbproj -c Release -v q -nologo
gcc -shared -fPIC -o stubs/sensor/ptyshim.so stubs/sensor/ptyshim.c -ldl
rm -f /dev/ttyS99
mono stubs/sensor/bin/Release/net48/Sensor.exe /dev/ttyS99 &
pids=$!
trap 'kill $pids 2>/dev/null' EXIT
if [ -z "$DISPLAY" ]; then
    Xvfb :99 -screen 0 1024x768x24 &
    pids="$pids $!"
    export DISPLAY=:99
fi
while [ ! -e /dev/ttyS99 ]; do sleep 0.2; done
export DESKTOP_SESSION=kde MONO_IOMAP=all
LD_PRELOAD=$PWD/stubs/sensor/ptyshim.so mono src/bin/Release/net48/linux-x64/App.exe
