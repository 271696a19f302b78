#!/bin/bash
# Starts the program 003 (NenAIOCRSupportTool.exe) under Mono, inside Xvfb when there is no display, with what it needs
# (scripts/env.d): the SQL Server stand-in with the seeded databases, the web stand-in (cloud Web API), the Win32
# stand-in with ScanSnap Home, MONO_IOMAP=all and the registry of an installed e-PAP, e-PAP cloud and ScanSnap Home.
set -e
source "$(dirname "$0")/env.sh"
cd "$ROOT"
dotnet build 003_NenAIOCRSupportTool/src/NenAIOCRSupportTool.vbproj -nologo -v:q -clp:NoSummary
dotnet build stubs/WebServices/WebServices.vbproj -nologo -v:q -clp:NoSummary
standins_up
with_display mono bin/NenAIOCRSupportTool.exe "$@"
