#!/usr/bin/env bash
# Runs the auto reminder service in this console (Ctrl+C stops it) with the notification hub
# stand-in (stubs/NotificationHub) listening at the address of the service's configuration.
# Needs the SQL Server stand-in (stubs/SqlServer/start.sh). Points the company settings at it
# (stubs/SqlServer/seed-registry.sh) and creates the company database there through LinqLayer's own
# install path (SilentDatabaseUpdate) when it is new. Messages the hub receives:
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
(cd "$bin" && INSTALL_PORT="$sqlport" MONO_IOMAP=all csharp -r:./LinqLayer.dll -e '
LinqLayer.Utility.DisableUI = true;
LinqLayer.Utility.ForceOverrideSQLConnectionString("Data Source=127.0.0.1," + Environment.GetEnvironmentVariable("INSTALL_PORT") + ";Initial Catalog=PelriNorPro;User ID=sa;Password=stand-in");
LinqLayer.SilentDatabaseUpdate.DoUpdates();')
address=$(grep -o 'address="[^"]*"' "$bin/AutoReminderEngine.Service.exe.config" | head -1 | cut -d'"' -f2)
mkdir -p "$data/events"
mono "$hub" "$address" "$data/notifications.log" &
hubpid=$!
trap 'kill $hubpid 2>/dev/null' EXIT
echo "notification hub stand-in at $address, messages in $data/notifications.log; event log: $data/events/Application"
cd "$bin"
MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$data/events" mono AutoReminderEngine.Service.exe -console
