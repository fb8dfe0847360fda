#!/usr/bin/env bash
# Installs, builds, and runs every test under Xvfb; ends with a line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
bash tools/install.sh || exit 1
bash tools/build.sh || exit 1
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log=$(mktemp)
MONO_IOMAP=all WINMM_LOG= xvfb-run -a mono "$runner" \
  001_VideoPlayer/Tests/bin/Debug/net48/VideoPlayer.Tests.dll \
  002_MiniPiano/Tests/bin/Debug/net48/MiniPiano.Tests.dll -noappdomain -parallel none 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
read -r total failed <<<"$(grep -E '^\s+\S+\s+Total: ' "$log" | sed -E 's/.*Total: *([0-9]+), Errors: *([0-9]+), Failed: *([0-9]+), Skipped: *([0-9]+).*/\1 \2 \3 \4/' |
  awk '{t+=$1-$4; f+=$2+$3} END {print t+0, f+0}')"
echo "$((total - failed)) passed, $failed failed"
[ "$rc" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
