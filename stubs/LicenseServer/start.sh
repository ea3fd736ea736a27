#!/usr/bin/env bash
# Starts the licence/update/error-report stand-in (LicenseServer.exe under Mono) on 127.0.0.1:<port>
# in the background and waits until it listens. Stop it with stop.sh.
# Usage: start.sh [port]   (default 8733)
# Environment: LICENSE_STANDIN_DATA (data folder: updates/, error-reports.log, the pid and log files;
# default /tmp/license-standin).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
port="${1:-8733}"
data="${LICENSE_STANDIN_DATA:-/tmp/license-standin}"
mkdir -p "$data"
exe=$(ls -t "$here"/bin/*/net48/LicenseServer.exe 2>/dev/null | head -1 || true)
if [ -z "$exe" ]; then
    dotnet build "$here/LicenseServer.csproj" -nologo -v q >&2
    exe="$here/bin/Debug/net48/LicenseServer.exe"
fi
nohup mono "$exe" "http://127.0.0.1:$port/" "$data" >"$data/standin.log" 2>&1 &
echo $! >"$data/standin.pid"
for _ in $(seq 1 60); do
    if grep -q "listening on" "$data/standin.log" 2>/dev/null; then
        echo "licence/update/error-report stand-in on http://127.0.0.1:$port/"
        exit 0
    fi
    kill -0 "$(cat "$data/standin.pid")" 2>/dev/null || break
    sleep 0.5
done
echo "stand-in did not start: see $data/standin.log" >&2
exit 1
