#!/usr/bin/env bash
# Builds CardSharp and runs its tests under Mono with Xvfb as the display, installing what is missing.
set -euo pipefail
cd "$(dirname "$0")"
missing=""
command -v mono >/dev/null || missing="$missing mono-complete"
command -v xvfb-run >/dev/null || missing="$missing xvfb xauth"
command -v espeak-ng >/dev/null || missing="$missing espeak-ng"
if [ -n "$missing" ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi
dotnet build CardSharp.slnx
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
# The runner runs from build/, so that the program finds its data beside it.
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/* build/
# A fresh user and machine registry, so the run starts as a first start of the trial, and sound
# going to ALSA's null device, as this machine has no sound card.
home=$(mktemp -d)
trap 'rm -rf "$home"' EXIT
echo 'pcm.!default { type null }' > "$home/.asoundrc"
cd build
HOME=$home MONO_REGISTRY_PATH=$home/machine MONO_IOMAP=all \
  xvfb-run -a -s "-screen 0 1280x1024x24" mono xunit.console.exe CardSharp.Tests.dll -parallel none
