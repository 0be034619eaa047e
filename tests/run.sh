#!/usr/bin/env bash
# Builds the program and the tests, then runs the tests under mono inside a virtual display.
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/LoopUnload.Tests.vbproj -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
MONO_IOMAP=all xvfb-run -a mono "$runner" tests/bin/Debug/net48/LoopUnload.Tests.dll -noshadow -parallel none \
  | tee /dev/stderr | sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' \
  | while read -r total errors failed skipped; do
      echo "tests: $((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
    done
