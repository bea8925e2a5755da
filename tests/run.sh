#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono. The stand-ins must be up
# (stubs/start.sh) and a display must be there (xvfb-run).
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
for env in "$root"/.run/env.*.sh; do [ -f "$env" ] && . "$env"; done
cd "$root"
dotnet build tests/Tests.vbproj -nologo -v q
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Debug/net48/ActiveDirectory20.Tests.dll --inprocess --noresult --nocolor "$@"
