#!/usr/bin/env bash
# Starts the cytelor server's parent host (cytelor.server.exe) as the service "cytelorServer", the name
# ServerHost.PerformUpdate hands to mibeTec: registers it with the service-control stand-in
# (stubs/ServiceProcess) in $SERVICECONTROL_DATA/cytelorServer (default $TMPDIR/ServiceControl): this script
# as the command that starts it, this process (the host, after exec) as the one that runs it. So mibeTec
# can wait for the host to end and start it again after an update. Needs the SQL Server stand-in, a seeded
# company and the database (README). mibeTec's log (event log): files under $CYTELOR_EVENTS/Application
# (default /tmp/cytelor-events). Stop: Ctrl+C, or kill the pid in the registration.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
service="${SERVICECONTROL_DATA:-${TMPDIR:-/tmp}/ServiceControl}/cytelorServer"
events="${CYTELOR_EVENTS:-/tmp/cytelor-events}"
exe="$here/bin/Debug/net48/cytelor.server.exe"
[ -f "$exe" ] || dotnet build "$here/cytelor.server.csproj" -nologo -v q >&2
mkdir -p "$service" "$events"
echo "exec \"$here/start.sh\"" >"$service/command"
echo $$ >"$service/pid"
MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$events" exec mono "$exe"
