#!/usr/bin/env bash
# The README's test command: builds the program and its tests, readies the stand-ins
# (stubs/setup.sh) and runs the tests under Mono in the program's folder, under Xvfb.
set -euo pipefail
repo="$(cd "$(dirname "$0")/.." && pwd)"
dotnet build "$repo/tests/EasyPalFront.Tests/EasyPalFront.Tests.vbproj" -nologo -v q
tests="$repo/tests/EasyPalFront.Tests/bin/Debug/net48"
bash "$repo/stubs/setup.sh" "$repo/src/bin/Debug/net48/EasyPalFront.exe.config" "$tests/EasyPalFront.exe.config"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all MONO_MANAGED_WATCHER=1
cd "$repo/src/bin/Debug/net48"
xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" "$tests/EasyPalFront.Tests.dll" -noshadow -noappdomain "$@"
