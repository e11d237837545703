#!/usr/bin/env bash
# Starts the database of briraRo: MariaDB with its own data folder under var/ (no system service) and, in front of
# it, the SQL Server stand-in of this folder on 127.0.0.1:1433. Applies sql/schema.sql and sql/rows.sql through the
# stand-in when they are not applied yet, and, once bin/bradavel.foundation.dll is built, sets the administrator's
# password with it. Running it again leaves what runs running. "start.sh stop" stops both.
# Needs Debian's mariadb-server, the dotnet SDK and, for the password, mono (mcs).
# Environment: SQLSERVER_PORT (1433), MARIADB_PORT (3306), BRIRARO_VAR (<repo>/var), BRIRARO_ADMIN_PASSWORD (admin),
# BRIRARO_FTP_USER / BRIRARO_FTP_PASSWORD (briraro), SQLSERVER_STANDIN_LOG=1 logs every statement.
set -euo pipefail
export PATH="$PATH:/usr/sbin:/usr/local/sbin"
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
var=${BRIRARO_VAR:-$root/var}
data=$var/mariadb run=$var/run log=$var/log
ss_port=${SQLSERVER_PORT:-1433} my_port=${MARIADB_PORT:-3306}
sock=$run/mariadb.sock dll=$here/bin/SqlServer.dll
mariadb_cs="Server=127.0.0.1;Port=$my_port;User ID=briraro;Password=briraro"
mkdir -p "$data" "$run" "$log"

sql() { mariadb --no-defaults --socket="$sock" -uroot -N -B -e "$1"; }
alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }
fail() { echo "start.sh: $1" >&2; [ -n "${2:-}" ] && tail -n 30 "$2" >&2; exit 1; }

if [ "${1:-}" = stop ]; then
    alive "$run/sqlserver.pid" && kill "$(cat "$run/sqlserver.pid")"
    mariadb-admin --no-defaults --socket="$sock" -uroot shutdown 2>/dev/null || true
    exit 0
fi

for t in mariadbd mariadb mariadb-install-db mariadb-admin dotnet; do
    command -v $t >/dev/null || fail "$t is missing (apt-get install mariadb-server; the dotnet SDK)"
done

# MariaDB
opts=(--no-defaults --datadir="$data" --lower-case-table-names=1 --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci)
[ "$(id -u)" = 0 ] && opts+=(--user=root)
if [ ! -d "$data/mysql" ]; then
    mariadb-install-db "${opts[@]}" --auth-root-authentication-method=normal --skip-test-db >"$log/mariadb-install.log" 2>&1 \
        || fail "mariadb-install-db failed" "$log/mariadb-install.log"
fi
if ! mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1; then
    setsid mariadbd "${opts[@]}" --socket="$sock" --port="$my_port" --bind-address=127.0.0.1 --skip-name-resolve \
        --pid-file="$run/mariadb.pid" --log-error="$log/mariadb.log" </dev/null >/dev/null 2>&1 &
    for _ in $(seq 120); do mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 && break; sleep 0.5; done
    mariadb-admin --no-defaults --socket="$sock" -uroot ping >/dev/null 2>&1 || fail "MariaDB did not start (port $my_port in use?)" "$log/mariadb.log"
fi
sql "CREATE USER IF NOT EXISTS 'briraro'@'127.0.0.1' IDENTIFIED BY 'briraro'; GRANT ALL ON *.* TO 'briraro'@'127.0.0.1'"

# the SQL Server stand-in, restarted when it was built anew
dotnet build "$here/SqlServer.csproj" -nologo -v q >"$log/sqlserver-build.log" 2>&1 || fail "building the stand-in failed" "$log/sqlserver-build.log"
pid=$run/sqlserver.pid
if alive "$pid" && [ "$dll" -nt "$pid" ]; then
    kill "$(cat "$pid")"
    for _ in $(seq 50); do alive "$pid" || break; sleep 0.2; done
fi
if ! alive "$pid"; then
    SQLSERVER_MARIADB="$mariadb_cs" setsid dotnet "$dll" --port "$ss_port" </dev/null >>"$log/sqlserver.log" 2>&1 &
    echo $! >"$pid"
fi
for _ in $(seq 60); do (exec 3<>"/dev/tcp/127.0.0.1/$ss_port") 2>/dev/null && break; sleep 0.5; done
alive "$pid" && (exec 3<>"/dev/tcp/127.0.0.1/$ss_port") 2>/dev/null || fail "the stand-in did not start (port $ss_port in use?)" "$log/sqlserver.log"

# the schema and the first rows; a half-applied schema is dropped first
if [ "$(sql "SELECT COUNT(*) FROM mssql_sys.applied WHERE file IN ('schema.sql', 'rows.sql')")" != 2 ]; then
    for s in $(sed -n 's/^CREATE SCHEMA \[\([^]]*\)\].*/\1/p' "$root/sql/schema.sql" | sort -u); do sql "DROP DATABASE IF EXISTS \`$s\`"; done
    SQLSERVER_MARIADB="$mariadb_cs" dotnet "$dll" --apply "$root/sql/schema.sql" "$root/sql/rows.sql" >"$log/schema.log" 2>&1 \
        || fail "applying sql/ failed" "$log/schema.log"
fi

# the administrator's password, encrypted by the program's own code
if [ -f "$root/bin/bradavel.foundation.dll" ] && [ "$(sql "SELECT (SELECT COUNT(*) FROM _user.users WHERE \`User\` = 'admin' AND Password IS NULL)
        + (SELECT COUNT(*) FROM _sys.settings WHERE \`Key\` IN ('FTP_Username', 'FTP_Password') AND Value IS NULL)")" != 0 ]; then
    mcs -nologo -r:System.Data.dll -r:"$root/bin/bradavel.foundation.dll" -out:"$var/SeedLogin.exe" "$here/seed/SeedLogin.cs" >"$log/seed.log" 2>&1 \
        && MONO_PATH="$root/bin" mono "$var/SeedLogin.exe" "Server=127.0.0.1,$ss_port;Database=_BRADAVEL;User ID=sa;Password=sa" \
            admin "${BRIRARO_ADMIN_PASSWORD:-admin}" "${BRIRARO_FTP_USER:-briraro}" "${BRIRARO_FTP_PASSWORD:-briraro}" >>"$log/seed.log" 2>&1 \
        || fail "setting the administrator's password failed" "$log/seed.log"
fi
echo "SQL Server stand-in on 127.0.0.1,$ss_port (MariaDB on 127.0.0.1:$my_port)"
