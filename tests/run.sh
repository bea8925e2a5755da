#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono. The stand-ins must be up
# (stubs/start.sh) and a display must be there (xvfb-run).
set -eo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
for env in "$root"/.run/env.*.sh; do [ -f "$env" ] && . "$env"; done
cd "$root"
dotnet build tests/Tests.vbproj -nologo -v q
# One CPU: Mono's LDAP client (behind System.DirectoryServices) races its reader thread against
# DirectoryEntry.Dispose on two, which now and then throws a NullReferenceException. The tests run
# in the runner's own domain (their assemblies found through MONO_PATH): unloading a test domain at
# the end now and then aborts Mono.
MONO_PATH="${MONO_PATH:+$MONO_PATH:}$root/tests/bin/Debug/net48" taskset -c 0 mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Debug/net48/ActiveDirectory20.Tests.dll --inprocess --domain=None --noresult --nocolor "$@" | tee .run/tests.log
sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' .run/tests.log
