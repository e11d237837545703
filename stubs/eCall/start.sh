#!/usr/bin/env bash
# Starts the eCall web service stand-in on 127.0.0.1:8125 unless it already runs; it stores each
# SOAP call it accepts as an .xml file in var/ecall/ of the work tree and runs until the machine
# stops.
cd "$(dirname "$0")"
port=8125
folder="$(cd ../.. && pwd)/var/ecall"
up() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
up && exit 0
dotnet build eCall.csproj -nologo -v q >/dev/null || exit 1
mkdir -p "$folder"
nohup setsid dotnet bin/eCall.dll "$port" "$folder" >/dev/null 2>&1 < /dev/null &
for i in $(seq 100); do up && exit 0; sleep 0.2; done
echo "The eCall stand-in did not start on port $port." >&2
exit 1
