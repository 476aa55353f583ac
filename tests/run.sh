#!/usr/bin/env bash
# Builds the viewer, the sensor stand-in and the tests, then runs the tests on an Xvfb display
# against the stand-in (/dev/ttyS99) and a pty pair the tests feed (/dev/ttyS98 <-> /tmp/thermal-feed).
set -e
cd "$(dirname "$0")/.."
dotnet build tests/AppTests.vbproj -v q -nologo
dotnet build stubs/sensor/Sensor.vbproj -c Release -v q -nologo
gcc -shared -fPIC -o stubs/sensor/ptyshim.so stubs/sensor/ptyshim.c -ldl
rm -f /dev/ttyS99 /dev/ttyS98 /tmp/thermal-feed
mono stubs/sensor/bin/Release/net48/Sensor.exe /dev/ttyS99 &
pids=$!
socat pty,raw,echo=0,link=/dev/ttyS98 pty,raw,echo=0,link=/tmp/thermal-feed &
pids="$pids $!"
Xvfb :97 -screen 0 1024x768x24 &
pids="$pids $!"
trap 'kill $pids 2>/dev/null' EXIT
while [ ! -e /dev/ttyS99 ] || [ ! -e /tmp/thermal-feed ]; do sleep 0.2; done
runner=$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3" -name xunit.console.exe -path '*net48*' | head -n 1)
cd tests/bin/Debug/net48/linux-x64
DISPLAY=:97 DESKTOP_SESSION=kde MONO_IOMAP=all LD_PRELOAD=$OLDPWD/stubs/sensor/ptyshim.so \
    mono "$runner" AppTests.dll -parallel none -noshadow "$@"
