#!/usr/bin/env bash
# Builds HGM501, then starts it under Mono on the display in DISPLAY.
# The Mono runtime runs under a copy named HGM501, so that the program's check for a second copy finds it by name.
set -e
cd "$(dirname "$0")"
dotnet build src/HGM501.vbproj -nologo -v q
out=src/bin/Debug/net48
mono=$(readlink -f "$(command -v mono)")
cmp -s "$mono" "$out/HGM501" || cp "$mono" "$out/HGM501"
exec "$out/HGM501" "$out/HGM501.exe"
