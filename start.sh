#!/usr/bin/env bash
# Starts briraRo: a build when bin/briraRo.exe is missing, the stand-ins (among them the database, the
# SQL Server stand-in over MariaDB), then the program on $DISPLAY, or under Xvfb when there is no
# display. Log in with connection SQLServer, server 127.0.0.1, user admin, password admin.
cd "$(dirname "$0")"
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
# The native stand-in is linked into the build; the servers start after it (the data services stand-in
# builds on bradavel.data, and the database sets the administrator's password with bradavel.foundation.dll).
bash stubs/native/start.sh || exit 1
if [ ! -f bin/briraRo.exe ]; then
    dotnet build briraRo.sln -nologo -v q || exit 1
fi
for s in stubs/*/start.sh; do [ "$s" = stubs/native/start.sh ] || bash "$s" || exit 1; done
if [ -n "$DISPLAY" ]; then
    exec mono bin/briraRo.exe "$@"
else
    exec xvfb-run -a mono bin/briraRo.exe "$@"
fi
