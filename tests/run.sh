#!/usr/bin/env bash
# Builds the stand-ins, the program and the tests, then runs the tests under Mono and Xvfb.
# Usage: bash tests/run.sh   (from the project's root)
set -eo pipefail
cd "$(dirname "$0")/.."
OUT=tests/bin/Debug/net48
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
gcc -shared -fPIC -O2 -o "$OUT/libkernel32.so" stubs/native/kernel32.c -lpthread -lrt
cp "$OUT/libkernel32.so" src/bin/Debug/net48/
# The runner is copied beside the tests, so that the program's start-up folder is the tests' folder.
cp -n ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$OUT/" 2>/dev/null || true
cd "$OUT"
rm -rf Soft Data Back /dev/shm/_Soft_Supervise.pb
export MONO_IOMAP=all
xvfb-run -a mono xunit.console.exe Tests.dll -noshadow -parallel none "$@"
