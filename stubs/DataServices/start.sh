#!/usr/bin/env bash
# Starts the data services stand-in (Program.cs) on 127.0.0.1:$DATASERVICES_PORT (8126) unless it already
# runs; a stand-in built anew since it started is started again. It runs until the machine stops;
# "start.sh stop" stops it. Its log is var/log/dataservices.log of the work tree.
# Needs the dotnet SDK and mono.
cd "$(dirname "$0")"
port=${DATASERVICES_PORT:-8126}
var=${BRIRARO_VAR:-$(cd ../.. && pwd)/var}
pid=$var/run/dataservices.pid
mkdir -p "$var/run" "$var/log"
up() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
alive() { [ -f "$pid" ] && kill -0 "$(cat "$pid")" 2>/dev/null; }
if [ "${1:-}" = stop ]; then alive && kill "$(cat "$pid")"; exit 0; fi
dotnet build DataServices.csproj -nologo -v q >"$var/log/dataservices-build.log" 2>&1 || { tail -n 30 "$var/log/dataservices-build.log" >&2; exit 1; }
if alive && [ bin/DataServices.exe -nt "$pid" ]; then
    kill "$(cat "$pid")"
    for i in $(seq 50); do up || break; sleep 0.2; done
fi
up && exit 0
setsid mono bin/DataServices.exe "$port" </dev/null >>"$var/log/dataservices.log" 2>&1 &
echo $! >"$pid"
for i in $(seq 100); do up && exit 0; sleep 0.2; done
echo "The data services stand-in did not start on port $port." >&2
exit 1
