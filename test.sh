#!/usr/bin/env bash
# Builds every part and runs all tests under Mono, with Xvfb for a display.
set -eu
cd "$(dirname "$0")"
dotnet build Cameras.slnx -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" \
  001_QSIQSI/tests/bin/Debug/net48/QSIQSI.Tests.dll \
  002_QSI/tests/bin/Debug/net48/QSI.Tests.dll \
  -noappdomain -parallel none
