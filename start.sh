#!/usr/bin/env bash
# Builds and starts the program under Mono (under Xvfb when there is no display).
# Usage: bash start.sh   (from the project's root)
set -eo pipefail
cd "$(dirname "$0")"
dotnet build src/PLCAP.vbproj -nologo -v q
OUT=src/bin/Debug/net48
gcc -shared -fPIC -O2 -o "$OUT/libkernel32.so" stubs/native/kernel32.c -lpthread -lrt
cd "$OUT"
export MONO_IOMAP=all MONO_CONFIG="$PWD/../../../../stubs/serial/mono-serial.config"
if [ -n "${DISPLAY:-}" ]; then exec mono PLCAP.exe; else exec xvfb-run -a mono PLCAP.exe; fi
