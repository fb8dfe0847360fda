#!/usr/bin/env bash
# Installs what a new machine lacks: Mono, Xvfb, and the General MIDI sound set stand-in at
# {sys}\gm.dls, which under Mono is /gm.dls. NuGet packages come in with the build's restore.
set -euo pipefail
cd "$(dirname "$0")/.."
missing=""
for p in mono-complete xvfb xauth gcc; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
cp stubs/gmdls/gm.dls /gm.dls
