#!/bin/sh
# Builds libunlha32.so, the native stand-in for the Windows DLL Unlha32.dll (see unlha32.c).
# Usage: build.sh [OUTPUT_FOLDER]   default: this folder; put it beside the program's .exe
set -eu
HERE=$(cd "$(dirname "$0")" && pwd)
OUT=${1:-$HERE}
mkdir -p "$OUT"
gcc -shared -fPIC -O2 -Wall -Wextra -o "$OUT/libunlha32.so" "$HERE/unlha32.c"
echo "$OUT/libunlha32.so"
