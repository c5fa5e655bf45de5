#!/usr/bin/env bash
# Builds the stand-ins, the program and the tests, then runs the tests under Mono and Xvfb.
# Usage: bash tests/run.sh [xunit options]   (from the project's root)
# With BUILD_DIR set, the build and the run use that folder, so that runs can go side by side.
set -eo pipefail
cd "$(dirname "$0")/.."
ROOT=$PWD
OUT=${BUILD_DIR:+$BUILD_DIR/bin/Tests/Debug/net48}
OUT=${OUT:-tests/bin/Debug/net48}
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
gcc -shared -fPIC -O2 -o "$OUT/libkernel32.so" stubs/native/kernel32.c -lpthread -lrt
# The runner is copied beside the tests, so that the program's start-up folder is the tests' folder.
PKG=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
cp -n "$PKG"xunit.runner.console/2.9.3/tools/net48/* "$OUT/" 2>/dev/null || true
cd "$OUT"
rm -rf Soft Back
find Data -mindepth 1 -maxdepth 1 ! -name Images -exec rm -rf {} + 2>/dev/null || true
export MONO_IOMAP=all MONO_CONFIG="$ROOT/stubs/serial/mono-serial.config" KERNEL32_SESSION="$(echo "${BUILD_DIR:-}" | tr / _)"
timeout -s KILL 1500 xvfb-run -a mono xunit.console.exe Tests.dll -noshadow -parallel none "$@"
