#!/usr/bin/env bash
# Runs the auto reminder service in this console (Ctrl+C stops it) with the notification hub
# stand-in (stubs/NotificationHub) listening at the address of the service's configuration.
# Needs the SQL Server stand-in (stubs/SqlServer/start.sh). Points the company settings at it
# (stubs/SqlServer/seed-registry.sh) and creates the company database there through LinqLayer's own
# install path (SilentDatabaseUpdate, through its start 012_LinqLayer/dbupdate) when it is new. Messages the hub receives:
# $REMINDER_DATA/notifications.log; event log entries: files under $REMINDER_DATA/events/Application.
# Usage: start.sh [company] [sql port]   (defaults AutoReminder and 14330)
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
company="${1:-AutoReminder}"
sqlport="${2:-14330}"
data="${REMINDER_DATA:-/tmp/autoreminder}"
bin="$here/host/bin/Debug/net48"
hub="$here/../stubs/NotificationHub/bin/Debug/net48/NotificationHub.exe"
updater="$here/../012_LinqLayer/dbupdate/bin/Debug/net48/DatabaseUpdater.exe"
[ -f "$bin/AutoReminderEngine.Service.exe" ] || dotnet build "$here/host/AutoReminderEngine.Service.csproj" -nologo -v q >&2
[ -f "$hub" ] || dotnet build "$here/../stubs/NotificationHub/NotificationHub.csproj" -nologo -v q >&2
[ -f "$updater" ] || dotnet build "$here/../012_LinqLayer/dbupdate/DatabaseUpdater.vbproj" -nologo -v q >&2
"$here/../stubs/SqlServer/seed-registry.sh" "$company" "$sqlport"
# SilentDatabaseUpdate.DoUpdates on the seeded connection (nothing to do when the database is current)
MONO_IOMAP=all mono "$updater"
address=$(grep -o 'address="[^"]*"' "$bin/AutoReminderEngine.Service.exe.config" | head -1 | cut -d'"' -f2)
mkdir -p "$data/events"
mono "$hub" "$address" "$data/notifications.log" &
hubpid=$!
trap 'kill $hubpid 2>/dev/null' EXIT
echo "notification hub stand-in at $address, messages in $data/notifications.log; event log: $data/events/Application"
cd "$bin"
MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$data/events" mono AutoReminderEngine.Service.exe -console
