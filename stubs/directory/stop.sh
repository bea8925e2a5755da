#!/bin/bash
# Stops the Active Directory stand-in started by start.sh: the LDAP proxy and samba.
HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
RUN=$(cd "$HERE/../.." && pwd)/.run
for f in "$RUN/ldapproxy/pid" "$RUN/samba/run/samba.pid"; do
  if [ -f "$f" ] && kill -0 "$(cat "$f")" 2>/dev/null; then
    pid=$(cat "$f"); kill "$pid"
    for i in $(seq 40); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
  fi
  rm -f "$f"
done
