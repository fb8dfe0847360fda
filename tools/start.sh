#!/usr/bin/env bash
# Starts one program: tools/start.sh VideoPlayer [video.wmv]  or  tools/start.sh MiniPiano [project.lpiano]
# Builds it first when needed; runs under Xvfb when there is no display.
set -euo pipefail
args=()
for a in "${@:2}"; do [ -e "$a" ] && a=$(realpath "$a"); args+=("$a"); done
cd "$(dirname "$0")/.."
case "${1:-}" in
  VideoPlayer) dir=001_VideoPlayer/src ;;
  MiniPiano) dir=002_MiniPiano/src ;;
  *) echo "usage: tools/start.sh VideoPlayer|MiniPiano [file]" >&2; exit 2 ;;
esac
exe="$dir/bin/Debug/net48/$1.exe"
[ -f "$exe" ] || { bash tools/install.sh && bash tools/build.sh; }
export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe" "${args[@]}"; else exec xvfb-run -a mono "$exe" "${args[@]}"; fi
