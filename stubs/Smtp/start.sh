#!/usr/bin/env bash
# Starts the SMTP stand-in on 127.0.0.1:2525 unless it already runs; it stores each mail it
# receives as a .eml file in var/smtp/ of the work tree and runs until the machine stops.
cd "$(dirname "$0")"
port=2525
folder="$(cd ../.. && pwd)/var/smtp"
up() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
up && exit 0
dotnet build Smtp.csproj -nologo -v q >/dev/null || exit 1
mkdir -p "$folder"
nohup setsid dotnet bin/Smtp.dll "$port" "$folder" >/dev/null 2>&1 < /dev/null &
for i in $(seq 100); do up && exit 0; sleep 0.2; done
echo "The SMTP stand-in did not start on port $port." >&2
exit 1
