#!/usr/bin/env bash
# Runs the auto reminder service in this console (Ctrl+C stops it) with the notification hub
# stand-in (stubs/NotificationHub) listening at the address of the service's configuration.
# Needs the SQL Server stand-in (stubs/SqlServer/start.sh). Points the company settings at it
# (stubs/SqlServer/seed-registry.sh) and creates the company database there through LinqLayer's own
# install path (SilentDatabaseUpdate, through LinqLayer's install test) when it is new. Messages the hub receives:
# $REMINDER_DATA/notifications.log; event log entries: files under $REMINDER_DATA/events/Application.
# Usage: start.sh [company] [sql port]   (defaults AutoReminder and 14330)
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
company="${1:-AutoReminder}"
sqlport="${2:-14330}"
data="${REMINDER_DATA:-/tmp/autoreminder}"
bin="$here/host/bin/Debug/net48"
hub="$here/../stubs/NotificationHub/bin/Debug/net48/NotificationHub.exe"
[ -f "$bin/AutoReminderEngine.Service.exe" ] || dotnet build "$here/host/AutoReminderEngine.Service.csproj" -nologo -v q >&2
[ -f "$hub" ] || dotnet build "$here/../stubs/NotificationHub/NotificationHub.csproj" -nologo -v q >&2
"$here/../stubs/SqlServer/seed-registry.sh" "$company" "$sqlport"
# Nothing in the suite calls the install path but LinqLayer's install test: it runs
# SilentDatabaseUpdate.DoUpdates against the stand-in (a no-op when the database is current).
STANDIN_PORT="$sqlport" MONO_IOMAP=all dotnet test "$here/../012_LinqLayer/tests/LinqLayer.Tests/LinqLayer.Tests.vbproj" \
    -nologo -v q --filter FullyQualifiedName~DatabaseInstallTests >/dev/null
address=$(grep -o 'address="[^"]*"' "$bin/AutoReminderEngine.Service.exe.config" | head -1 | cut -d'"' -f2)
mkdir -p "$data/events"
mono "$hub" "$address" "$data/notifications.log" &
hubpid=$!
trap 'kill $hubpid 2>/dev/null' EXIT
echo "notification hub stand-in at $address, messages in $data/notifications.log; event log: $data/events/Application"
cd "$bin"
MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$data/events" mono AutoReminderEngine.Service.exe -console
