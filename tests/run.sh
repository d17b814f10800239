#!/usr/bin/env bash
# Builds everything and runs all tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build stubs/RevitHost/RevitHost.vbproj -c Release -nologo -v q
dotnet build tests/Tests.vbproj -c Release -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# The add-in's forms work in Activated: a window manager in the X session activates them, as on a desktop.
xvfb-run -a bash -c 'openbox & wm=$!; sleep 1; mono "$0" tests/bin/Release/net48/Tests.dll -noshadow "$@"; rc=$?; kill $wm; exit $rc' "$runner" "$@"
