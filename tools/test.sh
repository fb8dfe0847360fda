#!/usr/bin/env bash
# Installs, builds, and runs every test under Xvfb; ends with a line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
bash tools/install.sh || exit 1
bash tools/build.sh || exit 1
# The runner sits beside MiniPiano's tests: {AppEXE} is the folder of the process's own .exe, and
# the drum patterns are shipped beside the program.
bin=002_MiniPiano/Tests/bin/Debug/net48
cp "$HOME"/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/{xunit.console.exe*,xunit.runner.*.dll} "$bin/"
runner="$bin/xunit.console.exe"
log=$(mktemp)
MONO_IOMAP=all WINMM_LOG= timeout 900 xvfb-run -a mono "$runner" \
  001_VideoPlayer/Tests/bin/Debug/net48/VideoPlayer.Tests.dll \
  "$bin/MiniPiano.Tests.dll" -noappdomain -parallel none 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
read -r total failed <<<"$(grep -E '^\s+\S+\s+Total: ' "$log" | sed -E 's/.*Total: *([0-9]+), Errors: *([0-9]+), Failed: *([0-9]+), Skipped: *([0-9]+).*/\1 \2 \3 \4/' |
  awk '{t+=$1-$4; f+=$2+$3} END {print t+0, f+0}')"
echo "$((total - failed)) passed, $failed failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
