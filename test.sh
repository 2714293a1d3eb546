#!/bin/bash
# Builds both programs and runs all tests under Mono, with an Xvfb display and the directory
# stand-in of stubs/ad running.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
"$here/stubs/ad/start.sh"
export DISPLAY=${DISPLAY:-:99}
pgrep -x Xvfb > /dev/null || { Xvfb "$DISPLAY" -screen 0 1280x1024x24 > /dev/null 2>&1 & sleep 2; }
dotnet build "$here/tests/Tests.vbproj" -nologo -v q
export MONO_IOMAP=all
cd /
out=$(mktemp)
set +e
# The runner sits beside both programs, as the manager does: what the manager finds from its own
# start-up folder (Printermanager.exe for the F1 box) is there
bin=$here/tests/bin/Debug/net48
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* "$bin/"
mono "$bin/xunit.console.exe" "$bin/Tests.dll" -noshadow -parallel none | tee "$out"
status=${PIPESTATUS[0]}
awk '/Total:/ { gsub(",", ""); print $3 - $5 - $7 - $9 " passed, " $5 + $7 " failed" }' "$out"
exit $status
