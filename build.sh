#!/usr/bin/env bash
# Builds the program, the tests, the logger stand-in and the pty shim (stubs/bin/ptyshim.so).
set -e
cd "$(dirname "$0")"
dotnet build tests/LoopUnload.Tests.vbproj -nologo -v q
dotnet build stubs/Logger/Logger.vbproj -nologo -v q
mkdir -p stubs/bin
gcc -shared -fPIC -Wall -o stubs/bin/ptyshim.so stubs/ptyshim.c -ldl
