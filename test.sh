#!/usr/bin/env bash
# Builds everything and runs the tests (xunit console runner under Mono, in Xvfb).
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build DatenExport.slnx -nologo -v q || exit 1
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
log=$(mktemp)
xvfb-run -a -s "-screen 0 1280x800x24" mono "$runner" tests/GarlaRen.Tests/bin/Debug/net48/GarlaRen.Tests.dll -noshadow -parallel none | tee "$log"
rc=${PIPESTATUS[0]}
# The runner's summary "Total: N, Errors: E, Failed: F, Skipped: S" as one closing line.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" | tail -1 |
    awk '{ printf "%d passed, %d failed, %d skipped\n", $1 - $2 - $3 - $4, $2 + $3, $4 }'
rm -f "$log"
exit $rc
