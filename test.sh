#!/usr/bin/env bash
# Builds every project of briraRo.sln and runs its tests under Mono and Xvfb.
# Ends with the line "N passed, N failed".
cd "$(dirname "$0")"
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
# The native stand-in is linked into the build; the servers start after it (the SQL Server
# stand-in seeds the first login with the program's own bradavel.foundation.dll).
bash stubs/native/start.sh || exit 1
dotnet build briraRo.sln -nologo -v q || exit 1
for s in stubs/*/start.sh; do [ "$s" = stubs/native/start.sh ] || bash "$s" || exit 1; done
log=$(mktemp)
# -noreset: Xvfb would otherwise reset when its last client leaves and refuse a test host that
# connects in that moment.
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" dotnet test briraRo.sln --no-build -nologo 2>&1 | tee "$log"
awk '/(Passed|Failed)! +- +Failed: +[0-9]+, Passed: +[0-9]+/ {
       gsub(",", ""); for (i = 1; i <= NF; i++) { if ($i == "Failed:") f += $(i+1); if ($i == "Passed:") p += $(i+1) } }
     END { printf "%d passed, %d failed\n", p, f; exit (f > 0 || p == 0) }' "$log"
