#!/usr/bin/env bash
# Builds everything and runs the tests under Mono (a display from Xvfb); ends with "N passed, N failed".
set -o pipefail
cd "$(dirname "$0")/.."
dotnet build HyDrawCAD.sln -nologo -v q -clp:ErrorsOnly || exit 1
export MONO_IOMAP=all
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xvfb=$!
  export DISPLAY=:97
  sleep 1
fi
cd bin
# A home of its own: the Mono registry and the settings files the tests write start empty on every run.
home=$(mktemp -d)
HOME="$home" timeout 1800 mono xunit.console.exe HyDrawCAD.Tests.dll -noshadow -parallel none | tee "$home/tests.log"
rc=$?
[ -n "${xvfb:-}" ] && kill "$xvfb"
line=$(grep -E 'Total: [0-9]+' "$home/tests.log" | tail -1)
rm -rf "$home"
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
if [ -z "$line" ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$((total - failed - errors - skipped)) passed, $((failed + errors)) failed"
[ "$rc" -eq 0 ] && [ "$((failed + errors))" -eq 0 ]
