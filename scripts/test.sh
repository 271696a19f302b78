#!/bin/bash
# Builds every part and runs the tests under Mono (inside Xvfb when there is no display).
set -e
source "$(dirname "$0")/env.sh"
cd "$ROOT"
dotnet build Jalnorex.sln -nologo -v:q -clp:NoSummary
# the tests write HKCU (Mono keeps it under $HOME/.mono/registry): a private HOME, seeded by the stand-ins' start-up and the tests
home="$(mktemp -d)"
HOME="$home" standins_up
set +e
with_display env HOME="$home" mono "$XUNIT" bin/Jalnorex.Tests.dll -noshadow -parallel none -xml bin/test-results.xml "$@"
rc=$?
rm -rf "$home"
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("bin/test-results.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
PY
exit $rc
