#!/usr/bin/env bash
# Stands in for the FTP server that the exam media are uploaded to (the "FTP_URL" setting in [_sys].[Settings] of
# [online-dorterex], ftp://127.0.0.1/): server.py (Debian's python3-pyftpdlib) on 127.0.0.1, with the login that
# stubs/SqlServer/start.sh writes into the settings, storing into var/www, the folder that stubs/WebSite serves, so an
# uploaded file is shown from the "website" setting. Running it again leaves a running server running;
# "start.sh stop" stops it.
# Environment: FTP_PORT (21), BRIRARO_VAR (<repo>/var), BRIRARO_WWW (<var>/www),
# BRIRARO_FTP_USER / BRIRARO_FTP_PASSWORD (briraro).
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
root=$(cd "$here/../.." && pwd)
var=${BRIRARO_VAR:-$root/var}
www=${BRIRARO_WWW:-$var/www} run=$var/run log=$var/log
port=${FTP_PORT:-21}
pid=$run/ftp.pid
mkdir -p "$www/media" "$run" "$log"

alive() { [ -f "$pid" ] && kill -0 "$(cat "$pid")" 2>/dev/null; }
fail() { echo "start.sh: $1" >&2; [ -n "${2:-}" ] && tail -n 30 "$2" >&2; exit 1; }

if [ "${1:-}" = stop ]; then
    alive && kill "$(cat "$pid")"
    rm -f "$pid"
    exit 0
fi

python=python3
[ -x /usr/bin/python3 ] && python=/usr/bin/python3
"$python" -c "import pyftpdlib" 2>/dev/null || fail "pyftpdlib is missing (apt-get install python3-pyftpdlib)"

if ! alive; then
    (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && fail "port $port on 127.0.0.1 is taken (FTP_PORT)"
    setsid "$python" "$here/server.py" "$port" "$www" "${BRIRARO_FTP_USER:-briraro}" "${BRIRARO_FTP_PASSWORD:-briraro}" \
        </dev/null >>"$log/ftp.log" 2>&1 &
    echo $! >"$pid"
    for _ in $(seq 40); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.25; done
    alive && (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null || fail "the FTP server did not start" "$log/ftp.log"
fi
echo "FTP stand-in on ftp://127.0.0.1:$port/ ($www)"
