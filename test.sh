#!/usr/bin/env bash
# Builds CardSharp and runs its tests under Mono with Xvfb as the display, installing what is missing.
set -euo pipefail
cd "$(dirname "$0")"
missing=""
command -v mono >/dev/null || missing="$missing mono-complete"
command -v Xvfb >/dev/null || missing="$missing xvfb xauth"
command -v espeak-ng >/dev/null || missing="$missing espeak-ng"
if [ -n "$missing" ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
dotnet build CardSharp.slnx
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* build/
# A fresh user and machine registry, so the run starts as a first start of the trial.
home=$(mktemp -d)
# Sound goes to ALSA's null device, as this machine has no sound card.
echo 'pcm.!default { type null }' > "$home/.asoundrc"
Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb; rm -rf "$home"' EXIT
sleep 1
cd build
HOME=$home MONO_REGISTRY_PATH=$home/machine MONO_IOMAP=all DISPLAY=:97 mono xunit.console.exe CardSharp.Tests.dll -parallel none
