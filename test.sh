#!/usr/bin/env bash
# Builds src, stubs and tests, then runs the xunit tests under Mono (needs DISPLAY for the forms).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"
cd tests/bin/Debug/net48
# The forms write their archive folders and registry under the home folder: give the tests a fresh one.
export HOME="$(mktemp -d)"
export ELSALIN_DEVICES="$PWD/devices.txt"
MONO_IOMAP=all mono "$runner" ELSALIN.Tests.dll -parallel none -noappdomain "$@"
