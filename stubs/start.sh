#!/usr/bin/env bash
# Builds the program and starts it with its stand-ins (see README): the FTP and web servers,
# the user32 stand-in, and Xvfb when there is no display.
set -euo pipefail
repo="$(cd "$(dirname "$0")/.." && pwd)"
dotnet build "$repo/src/EasyPalFront.vbproj" -nologo -v q
program="$repo/src/bin/Debug/net48"
bash "$repo/stubs/setup.sh" "$program/EasyPalFront.exe.config"
export MONO_IOMAP=all MONO_MANAGED_WATCHER=1
cd "$program"
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1024x768x24" mono EasyPalFront.exe; fi
exec mono EasyPalFront.exe
