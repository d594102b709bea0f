#!/bin/bash
# Builds the stand-ins and the program, then runs the tests. They open windows: run it under
# a display, or as "xvfb-run -a ./test.sh".
set -e
cd "$(dirname "$0")"
bash stubs/build.sh
MONO_IOMAP=all LD_LIBRARY_PATH=$PWD/stubs/bin dotnet test tests
