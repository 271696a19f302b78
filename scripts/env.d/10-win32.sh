# Win32 stand-in (stubs/Win32): builds libwin32.so and its Mono config into bin/win32 when they are
# missing or older than their sources, and points MONO_CONFIG at that config. Safe to source twice.
W32="$ROOT/bin/win32"
if [ ! -e "$W32/mono.config" ] || [ -n "$(find "$ROOT/stubs/Win32" -type f -newer "$W32/mono.config")" ]; then
  bash "$ROOT/stubs/Win32/build.sh" "$W32"
fi
export MONO_CONFIG="$W32/mono.config"
