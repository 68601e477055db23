#!/usr/bin/env bash
# Builds the stand-ins and every part, then runs the tests under Xvfb with the stand-ins in use.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p stubs/lib
gcc -shared -fPIC -O2 -o stubs/lib/libkernel32.so stubs/kernel32/kernel32.c
dotnet build AdminTools.slnx
PATH="$PWD/stubs/bin:$PATH" LD_LIBRARY_PATH="$PWD/stubs/lib" MONO_IOMAP=all xvfb-run -a dotnet test AdminTools.slnx --no-build
