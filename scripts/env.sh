# Sourced by the test and run commands: the environment the programs need under Mono.
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
export MONO_IOMAP=all
# the Windows Explorer stand-in (opens a folder through xdg-open)
export PATH="$ROOT/stubs/Explorer:$PATH"
export XUNIT="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# run a command inside a virtual display when there is none
with_display() { if [ -n "$DISPLAY" ]; then "$@"; else xvfb-run -a -n $((RANDOM % 400 + 100)) -s "-screen 0 1280x1024x24" "$@"; fi; }
# after the build: each stand-in adds its own start-up in scripts/env.d (native libraries, servers, registry seed), run in name order
standins_up() { local f; for f in "$ROOT"/scripts/env.d/*.sh; do [ -e "$f" ] && source "$f"; done; true; }
