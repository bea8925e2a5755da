#!/usr/bin/env bash
# Starts every stand-in the program needs (run as root): the directory, the SQL Server stand-ins
# and the ODBC set-up, and points fontconfig at the fonts Windows has (fonts.conf). With "program"
# it then starts the program itself with their environment.
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$stubs")
for area in directory sql odbc; do
    [ -x "$stubs/$area/start.sh" ] || [ -f "$stubs/$area/start.sh" ] && bash "$stubs/$area/start.sh"
done
echo "export FONTCONFIG_FILE=$stubs/fonts.conf" > "$root/.run/env.fonts.sh"
if [ "$1" = program ]; then
    for env in "$root"/.run/env.*.sh; do [ -f "$env" ] && . "$env"; done
    dotnet build "$root/src/ActiveDirectory20Properties.vbproj" -nologo -v q
    # One CPU, as tests/run.sh says: Mono's LDAP client races on two.
    cd "$root/src/bin/Debug/net48" && exec taskset -c 0 mono ActiveDirectory20.exe
fi
