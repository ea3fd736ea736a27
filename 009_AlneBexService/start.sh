#!/usr/bin/env bash
# Starts the AlneBex service (009) on this machine against the stand-ins. Seeds the company settings
# (HKCU Software\Dormetro\SecAttr; Mono keeps them in ~/.mono/registry): the SQL Server stand-in
# (stubs/SqlServer/seed-registry.sh) and SignInEndpoint; gives the company an account number, its cloud id
# (tblMyCompanyInfo2.prodCode, 40417), when it has none; starts the sign-in stand-in (stubs/CloudSignIn), whose
# relay namespace puts the service's HTTP relay on 127.0.0.1:$RELAY_PORT and its transport on the next port.
# Needs the SQL Server stand-in running with the database installed (see README).
# Usage: start.sh [--console] [sql port] [company]     (defaults 14330, Demo)
#   without --console: as a service under mono-service (stop it with stop.sh);
#   --console: in this console through HexMaster.Helper (Ctrl+C or the end of the input stops it).
# The service's log: AlneBex.Service.log beside AlneBex.Service.exe; pid and lock files and the sign-in
# stand-in's output in $ALNEBEX_DATA (default /tmp/alnebex-service).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
console=false
if [ "${1:-}" = "--console" ]; then console=true; shift; fi
sqlport="${1:-14330}"
company="${2:-Demo}"
data="${ALNEBEX_DATA:-/tmp/alnebex-service}"
signin="http://127.0.0.1:${SIGNIN_PORT:-9340}/"
relay="127.0.0.1:${RELAY_PORT:-9350}"
mkdir -p "$data"

exe=$(ls -t "$here"/src/bin/*/net48/AlneBex.Service.exe 2>/dev/null | head -1 || true)
if [ -z "$exe" ]; then
    dotnet build "$here/src/AlneBex.Service.csproj" -nologo -v q >&2
    exe="$here/src/bin/Debug/net48/AlneBex.Service.exe"
fi
signinexe="$here/../stubs/CloudSignIn/bin/Debug/net48/CloudSignIn.exe"
[ -f "$signinexe" ] || dotnet build "$here/../stubs/CloudSignIn/CloudSignIn.csproj" -nologo -v q >&2

"$here/../stubs/SqlServer/seed-registry.sh" "$company" "$sqlport"
SEED_SIGNIN="$signin" SEED_PORT="$sqlport" csharp -r:System.Data -e '
using (var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Dormetro\SecAttr"))
{
    key.SetValue("SignInEndpoint", Environment.GetEnvironmentVariable("SEED_SIGNIN"));
}
using (var connection = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1," + Environment.GetEnvironmentVariable("SEED_PORT") + ";Initial Catalog=PelriNorPro;User ID=sa;Password=stand-in"))
using (var command = new System.Data.SqlClient.SqlCommand("UPDATE tblMyCompanyInfo2 SET prodCode = @p0 WHERE fldCompanyID = 0 AND prodCode IS NULL", connection))
{
    command.Parameters.AddWithValue("@p0", "40417");
    connection.Open();
    command.ExecuteNonQuery();
    command.CommandText = "SELECT prodCode FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0";
    Console.WriteLine("company id (prodCode): " + command.ExecuteScalar());
}'

nohup mono "$signinexe" "$signin" "$relay" >"$data/signin.log" 2>&1 &
echo $! >"$data/signin.pid"
echo "sign-in stand-in at $signin; HTTP relay http://$relay/http/, transport tcp ${relay%:*}:$(( ${relay#*:} + 1 )); log $(dirname "$exe")/AlneBex.Service.log"
# mono-service takes the program's folder as the service's application base and config folder.
cd "$(dirname "$exe")"
export MONO_IOMAP=all
if $console; then
    # Program.Main runs the service through HexMaster.Helper only under a debugger. This one does
    # nothing: it answers Mono's soft-debugger handshake and reads what the runtime sends, so that
    # Debugger.IsAttached is true.
    rm -f "$data/debugger.port"
    python3 -c '
import socket
s = socket.socket(); s.bind(("127.0.0.1", 0)); s.listen(1)
print(s.getsockname()[1], flush=True)
c, _ = s.accept(); c.recv(13); c.sendall(b"DWP-Handshake")
while c.recv(4096): pass' >"$data/debugger.port" &
    debugger=$!
    trap 'kill $debugger $(cat "$data/signin.pid") 2>/dev/null; rm -f "$data/signin.pid"' EXIT
    until [ -s "$data/debugger.port" ]; do sleep 0.1; done
    mono --debug --debugger-agent=transport=dt_socket,address=127.0.0.1:$(cat "$data/debugger.port"),server=n,suspend=n AlneBex.Service.exe
else
    mono-service -l:"$data/service.lock" -d:"$(pwd)" AlneBex.Service.exe
    echo "service started (lock file $data/service.lock); stop: $here/stop.sh"
fi
