#!/bin/sh
# Builds SK5103, its stand-ins and its tests, and runs every test under Mono and Xvfb.
# Any argument narrows the run to the tests whose Class.Method contains it.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/SK5103.Tests.vbproj -v q -nologo -o out/tests
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" mono --debug out/tests/SK5103.Tests.exe "$@"
