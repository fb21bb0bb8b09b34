#!/usr/bin/env bash
# Builds src, stubs and tests, then runs the xunit tests under Mono (needs DISPLAY for the forms, and faketime).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"
cd tests/bin/Debug/net48
# The forms write their archive folders and registry under the home folder: give the tests a fresh one.
export HOME="$(mktemp -d)"
export ELSALIN_DEVICES="$PWD/devices.txt"
# The batch read shows its progress dialog on a second thread: Mono's X input method is not safe across threads.
export MONO_WINFORMS_XIM_STYLE=disabled
# The example devices' clocks and histories are fixed at 2026-12-15: the tests run at that date.
MONO_IOMAP=all faketime -f "@2026-12-15 16:30:00" mono "$runner" ELSALIN.Tests.dll -parallel none -noappdomain "$@"
