#!/usr/bin/env bash
# The test command: installs what a fresh Debian machine lacks, builds the library and the
# tests, and runs the tests under Mono inside a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."

need=()
for pkg in mono-complete libgdiplus xvfb xauth fonts-liberation2 poppler-utils; do
  dpkg -s "$pkg" >/dev/null 2>&1 || need+=("$pkg")
done
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 LANG=en_GB.UTF-8 MONO_IOMAP=all
dotnet build tests/RdSAP2009991.Tests.vbproj -c Release -nologo -v q

# The stand-in SQL Server (stubs/SqlServer) that the database tests reach: a free port, a fresh data
# folder; stopped by its process id when this script ends. The tests read the port from RDSAP_SQL_PORT.
dotnet build stubs/SqlServer/SqlServer.vbproj -c Release -nologo -v q
sqldata="$(mktemp -d)"
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll --port 0 --data "$sqldata" src/Database/*.sql >"$sqldata/server.log" 2>&1 &
sqlpid=$!
trap 'kill "$sqlpid" 2>/dev/null || true; rm -rf "$sqldata"' EXIT
for _ in $(seq 1 150); do
  RDSAP_SQL_PORT="$(sed -n 's/.*listening on 127\.0\.0\.1:\([0-9]*\).*/\1/p' "$sqldata/server.log")"
  [ -n "$RDSAP_SQL_PORT" ] && break
  kill -0 "$sqlpid" 2>/dev/null || { cat "$sqldata/server.log"; exit 1; }
  sleep 0.2
done
[ -n "$RDSAP_SQL_PORT" ] || { echo "the SQL Server stand-in did not start"; cat "$sqldata/server.log"; exit 1; }
export RDSAP_SQL_PORT

runner="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48" -name xunit.console.exe | head -1)"
log="$(mktemp)"
status=0
# HOME is this run's own, so the registry values the tests write (Mono keeps them under ~/.mono) are
# this run's alone, even while another run on the machine writes its own.
mkdir "$sqldata/home"
HOME="$sqldata/home" xvfb-run -a mono "$runner" tests/bin/Release/net48/RdSAP2009991.Tests.dll -noshadow 2>&1 | tee "$log" || status=$?
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$log" |
  awk '{ printf "%d passed, %d failed, %d skipped\n", $1 - $2 - $3 - $4, $2 + $3, $4 }'
rm -f "$log"
[ "$status" -eq 0 ] || { echo "--- SQL Server stand-in log:"; cat "$sqldata/server.log"; }
exit $status
