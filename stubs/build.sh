#!/bin/bash
# Builds the stand-ins into stubs/bin: libkernel32.so (the profile-file API) and xfire.exe
# (the client).
set -e
cd "$(dirname "$0")"
mkdir -p bin
gcc -shared -fPIC -Wall -o bin/libkernel32.so kernel32.c
gcc -Wall -o bin/xfire.exe xfire.c
