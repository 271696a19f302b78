#!/bin/bash
# Starts the framework program (008 PAP05.exe, which calls Pap05Main.Main) under Mono, inside Xvfb when there is no
# display, with the stand-ins and registry of scripts/env.d. `run-framework.sh cloud` starts the same exe as
# EPAPCLOUD.exe: the file name picks the mode (PAP05.EXE on-premises, EPAPCLOUD.EXE cloud).
set -e
source "$(dirname "$0")/env.sh"
cd "$ROOT"
dotnet build 008_Pap05Host/src/Pap05Host.vbproj -nologo -v:q -clp:NoSummary
dotnet build stubs/WebServices/WebServices.vbproj -nologo -v:q -clp:NoSummary
standins_up
exe=bin/PAP05.exe
if [ "$1" = cloud ]; then
  shift
  exe=bin/EPAPCLOUD.exe
  cp bin/PAP05.exe "$exe"; cp bin/PAP05.exe.config "$exe.config"
fi
with_display mono "$exe" "$@"
