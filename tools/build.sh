#!/usr/bin/env bash
# Builds both programs, the stand-ins in stubs/ and the test projects.
set -euo pipefail
cd "$(dirname "$0")/.."
gcc -shared -fPIC -O2 -o stubs/winmm/libwinmm.so stubs/winmm/winmm.c
for p in 001_VideoPlayer/Tests/VideoPlayer.Tests.vbproj 002_MiniPiano/Tests/MiniPiano.Tests.vbproj; do
  dotnet build -nologo -v q "$p"
done
