#!/bin/bash
# Builds the Win32 stand-in library into $1 (libwin32.so) and writes $1/mono.config: the system's
# Mono config with the dllmap entries of win32.config first. MONO_CONFIG points Mono at it.
set -e
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
OUT="$(mkdir -p "$1" && cd "$1" && pwd)"
gcc -O2 -Wall -shared -fPIC -o "$OUT/libwin32.so" "$HERE/win32.c" -lX11 -lXtst
sed "s|@LIB@|$OUT/libwin32.so|g" "$HERE/win32.config" > "$OUT/win32.config"
sed "/<configuration>/r $OUT/win32.config" /etc/mono/config > "$OUT/mono.config"
