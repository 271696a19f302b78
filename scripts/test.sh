#!/bin/bash
# Builds every part and runs the tests under Mono (inside Xvfb when there is no display).
# Without arguments each test class runs in a process of its own, as each start of a program has one;
# a class that fails, hangs (10 minutes) or crashes there is run once more and counts as failed only if
# it fails again (Mono's drawing library, libgdiplus, is not safe against its finalizer thread and
# now and then crashes a long GUI run). Arguments (-class, -method ...) run one process with them.
set -e
source "$(dirname "$0")/env.sh"
cd "$ROOT"
dotnet build Jalnorex.sln -nologo -v:q -clp:NoSummary
# the tests write HKCU (Mono keeps it under $HOME/.mono/registry): a private HOME, seeded by the stand-ins' start-up and the tests
home="$(mktemp -d)"
HOME="$home" standins_up
set +e
run() { with_display env HOME="$home" timeout 600 mono "$XUNIT" bin/Jalnorex.Tests.dll -noshadow -parallel none -xml "$@"; }
rm -rf bin/test-results && mkdir -p bin/test-results
bad=0
if [ $# -gt 0 ]; then
  run bin/test-results/run.xml "$@" || bad=1
else
  classes=$(csharp -e 'foreach (var t in System.Reflection.Assembly.LoadFrom("bin/Jalnorex.Tests.dll").GetTypes()) if (t.GetMethods().Any(m => m.GetCustomAttributes(false).Any(a => a.GetType().Name == "FactAttribute"))) print(t.FullName);')
  [ -n "$classes" ] || { echo "no test class found"; bad=1; }
  for c in $classes; do
    run "bin/test-results/$c.xml" -class "$c" || { echo "== $c failed; once more"; run "bin/test-results/$c.xml" -class "$c" || bad=1; }
  done
fi
rm -rf "$home"
python3 - "$bad" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
passed = failed = 0
for f in glob.glob("bin/test-results/*.xml"):
    try:
        a = ET.parse(f).getroot().find("assembly")
        passed += int(a.get("passed")); failed += int(a.get("failed")) + int(a.get("errors", 0))
    except Exception:
        failed += 1; print("no result in", f)
print(f"{passed} passed, {failed} failed")
sys.exit(1 if failed or sys.argv[1] != "0" else 0)
PY
