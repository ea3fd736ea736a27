#!/usr/bin/env bash
# Runs the PrireRia service in this console (through the HexMaster.Helper stand-in: Ctrl+C or the end
# of the input stops it). Needs the SQL Server stand-in (stubs/SqlServer/start.sh) holding the
# LinqLayer schema and the company's rows, and the licence stand-in (stubs/LicenseServer/start.sh).
# Seeds the company settings (HKCU Software\Dormetro\SecAttr; Mono: ~/.mono/registry) to point at
# both, then starts the service. Its event log entries are files under $PRIRERIA_EVENTS/Application.
# Usage: start.sh [sql port] [licence port]   (defaults 14330 and 8733)
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
sqlport="${1:-14330}"
licport="${2:-8733}"
events="${PRIRERIA_EVENTS:-/tmp/prireria-events}"
base="http://127.0.0.1:$licport"
seed=$(mktemp --suffix=.cs)
cat >"$seed" <<CS
using (var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr"))
{
    key.SetValue("SQLServer", "127.0.0.1");
    key.SetValue("Instance", "TalsaLin,$sqlport");
    key.SetValue("Database", "PelriNorPro");
    key.SetValue("RegistrationEndpoint", "$base/advRegSvc.asmx");
    key.SetValue("LicenseEndpoint", "$base/License.asmx");
    key.SetValue("MessageProxyEndpoint", "$base/UpdateService/MessageProxy.asmx");
    key.SetValue("UpdateEndpoint", "$base/UpdateService/UpdateInfoAsp.asmx");
}
CS
csharp "$seed" >/dev/null
rm -f "$seed"
exe=$(ls -t "$here"/src/bin/*/net48/PrireRia.exe 2>/dev/null | head -1 || true)
if [ -z "$exe" ]; then
    dotnet build "$here/src/PrireRia.csproj" -nologo -v q >&2
    exe="$here/src/bin/Debug/net48/PrireRia.exe"
fi
mkdir -p "$events"
echo "event log: $events/Application"
MONO_IOMAP=all MONO_EVENTLOG_TYPE="local:$events" exec mono "$exe"
