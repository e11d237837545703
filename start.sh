#!/usr/bin/env bash
# Starts briraRo: the stand-ins (among them the database, the SQL Server stand-in over MariaDB), a
# build when bin/briraRo.exe is missing, then the program on $DISPLAY, or under Xvfb when there is
# no display. Log in with connection SQLServer, server 127.0.0.1, user admin, password admin.
cd "$(dirname "$0")"
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
for s in stubs/*/start.sh; do [ -f "$s" ] && { bash "$s" || exit 1; }; done
if [ ! -f bin/briraRo.exe ]; then
    dotnet build briraRo.sln -nologo -v q || exit 1
    # The database sets the administrator's password with the bradavel.foundation.dll just built.
    bash stubs/SqlServer/start.sh || exit 1
fi
if [ -n "$DISPLAY" ]; then
    exec mono bin/briraRo.exe "$@"
else
    exec xvfb-run -a mono bin/briraRo.exe "$@"
fi
