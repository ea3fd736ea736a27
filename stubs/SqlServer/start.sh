#!/usr/bin/env bash
# Starts the SQL Server stand-in: a private MariaDB (own data folder, 127.0.0.1 only) and then
# SqlServer.exe under Mono, which speaks TDS on 127.0.0.1:<port>, creates the database `dbo` and
# hands each statement to MariaDB. Stop both with stop.sh.
# Usage: start.sh [port]   (default 14330)
# Environment: STANDIN_DATA (data folder, default /tmp/sqlserver-standin), STANDIN_MARIADB_PORT
# (default 33060), STANDIN_LOG=1 (log every statement to $STANDIN_DATA/standin.log).
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
port="${1:-14330}"
data="${STANDIN_DATA:-/tmp/sqlserver-standin}"
myport="${STANDIN_MARIADB_PORT:-33060}"
mkdir -p "$data"
asroot=""
[ "$(id -u)" = 0 ] && asroot="--user=root"

if ! mariadb-admin --no-defaults -h 127.0.0.1 -P "$myport" -u root ping >/dev/null 2>&1; then
    if [ ! -d "$data/db/mysql" ]; then
        mariadb-install-db --no-defaults --datadir="$data/db" $asroot \
            --auth-root-authentication-method=normal --skip-test-db >"$data/install.log" 2>&1
    fi
    mariadbd --no-defaults --datadir="$data/db" $asroot --bind-address=127.0.0.1 --port="$myport" \
        --socket="$data/mariadb.sock" --pid-file="$data/mariadb.pid" --log-error="$data/mariadb.err" \
        --sql-mode=MSSQL --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci \
        --skip-name-resolve >/dev/null 2>&1 &
    for _ in $(seq 1 120); do
        mariadb-admin --no-defaults -h 127.0.0.1 -P "$myport" -u root ping >/dev/null 2>&1 && break
        sleep 0.5
    done
fi

exe=$(ls -t "$here"/bin/*/net48/SqlServer.exe 2>/dev/null | head -1 || true)
if [ -z "$exe" ]; then
    dotnet build "$here/SqlServer.csproj" -nologo -v q >&2
    exe="$here/bin/Debug/net48/SqlServer.exe"
fi
STANDIN_MARIADB="Server=127.0.0.1;Port=$myport;User ID=root;Database=dbo" \
    nohup mono "$exe" "$port" >"$data/standin.log" 2>&1 &
echo $! >"$data/standin.pid"
for _ in $(seq 1 120); do
    if grep -q "listening on" "$data/standin.log" 2>/dev/null; then
        echo "SQL Server stand-in on 127.0.0.1,$port"
        exit 0
    fi
    kill -0 "$(cat "$data/standin.pid")" 2>/dev/null || break
    sleep 0.5
done
echo "stand-in did not start: see $data/standin.log" >&2
exit 1
