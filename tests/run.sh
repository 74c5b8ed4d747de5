#!/usr/bin/env bash
# The test command: installs what a fresh Debian machine lacks, builds the library and the
# tests, and runs the tests under Mono inside a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."

need=()
for pkg in mono-complete libgdiplus xvfb xauth fonts-liberation2; do
  dpkg -s "$pkg" >/dev/null 2>&1 || need+=("$pkg")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 LANG=en_GB.UTF-8 MONO_IOMAP=all
dotnet build tests/RdSAP2009991.Tests.vbproj -c Release -nologo -v q

runner="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)"
log="$(mktemp)"
status=0
xvfb-run -a mono "$runner" tests/bin/Release/net48/RdSAP2009991.Tests.dll -noshadow 2>&1 | tee "$log" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" |
  awk '{ printf "%d passed, %d failed, %d skipped\n", $1 - $2 - $3 - $4, $2 + $3, $4 }'
rm -f "$log"
exit $status
