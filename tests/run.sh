#!/usr/bin/env bash
# Builds everything (build.sh), then runs the tests under mono inside a virtual display, with the
# pty shim loaded so that the program can open the socat line that the tests start.
set -eo pipefail
cd "$(dirname "$0")/.."
bash build.sh
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out=$(mktemp)
status=0
MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/bin/ptyshim.so" xvfb-run -a mono "$runner" tests/bin/Debug/net48/LoopUnload.Tests.dll -noshadow -parallel none \
  | tee "$out" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$out" \
  | while read -r total errors failed skipped; do
      echo "tests: $((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
    done
rm -f "$out"
exit $status
