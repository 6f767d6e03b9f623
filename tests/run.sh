#!/usr/bin/env bash
# Builds everything (the rkplib stand-in and the sample device package included) and runs all
# tests under Mono and Xvfb. Extra arguments go to the xunit console runner (e.g. -method Name).
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Tests.vbproj -nologo -v q
nuget_root=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
export MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$nuget_root/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -noappdomain -xml tests/bin/results.xml "$@"
