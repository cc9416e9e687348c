#!/bin/sh
# Builds SK5103 and starts it with the demo data (stubs/MATE.xml) and the shipped settings
# (src/INI/), CUPS when it isn't running. Without a display it starts its own Xvfb.
set -e
cd "$(dirname "$0")/.."
dotnet build src/SK5103.vbproj -v q -nologo -o out/app
export MONO_IOMAP=all
lpstat -r 2>/dev/null | grep -q "is running" || /usr/sbin/cupsd
if [ -n "$DISPLAY" ]; then exec mono out/app/SK5103.exe; fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono out/app/SK5103.exe
