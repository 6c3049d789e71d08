#!/usr/bin/env bash
# Builds every part and runs all tests under Mono, with Xvfb for a display. The updater's tests
# run with a fresh home folder, where it writes its log and (on the Desktop) its EEPROM backups.
set -eu
cd "$(dirname "$0")"
dotnet build Cameras.slnx -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
home=$(mktemp -d)
mkdir -p "$home/Desktop"
HOME="$home" xvfb-run -a mono "$runner" \
  001_QSIQSI/tests/bin/Debug/net48/QSIQSI.Tests.dll \
  002_QSI/tests/bin/Debug/net48/QSI.Tests.dll \
  003_TeldaNia/tests/bin/Debug/net48/TeldaNia.Tests.dll \
  -noappdomain -parallel none
