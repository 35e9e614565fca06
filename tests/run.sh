#!/usr/bin/env bash
# Builds the program, the device stand-in and the tests, then runs the tests under Xvfb with Mono.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build stubs/device/VIP102Device.vbproj -nologo -v q
dotnet build tests/VIP102Tool.Tests.vbproj -nologo -v q
xvfb-run -a mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/VIP102Tool.Tests.dll -noshadow "$@"
