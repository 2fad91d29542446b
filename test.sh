#!/usr/bin/env bash
# Builds the whole suite, runs the tests under Mono inside a virtual screen, and prints
# "P passed, F failed"; exits non-zero when a test fails.
set -u
cd "$(dirname "$0")"
dotnet build TAV.sln -nologo -v q || exit 1
# The runner is run from bin/, so that Application.StartupPath is the suite's folder in the tests too.
cp "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/* bin/
runner=bin/xunit.console.exe
# TEMP and windir stand in for the folders that Windows always names.
export MONO_IOMAP=all TEMP="${TEMP:-/tmp}" windir="${windir:-C:\\Windows}"
# With no sound card, sounds go to ALSA's null device (stubs/Sound), else playing one never returns.
[ -e /proc/asound/cards ] || export ALSA_CONFIG_PATH="${ALSA_CONFIG_PATH:-$PWD/bin/asound.conf}"
out=$(mktemp)
xvfb-run -a mono "$runner" bin/Tests.dll -noshadow -parallel none "$@" 2>&1 | tee "$out"
line=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" "$out" | tail -n 1)
rm -f "$out"
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
[ -n "$line" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
