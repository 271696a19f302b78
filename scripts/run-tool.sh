#!/bin/bash
# Starts the program 003 (NenAIOCRSupportTool.exe) under Mono, inside Xvfb when there is no display.
set -e
source "$(dirname "$0")/env.sh"
cd "$ROOT"
dotnet build 003_NenAIOCRSupportTool/src/NenAIOCRSupportTool.vbproj -nologo -v:q -clp:NoSummary
standins_up
with_display mono bin/NenAIOCRSupportTool.exe "$@"
