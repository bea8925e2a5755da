#!/bin/bash
# Stops the SQL Server stand-in (TdsServer) started by start.sh.
HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
F=$(cd "$HERE/../.." && pwd)/.run/sql/server.pid
if [ -f "$F" ] && kill -0 "$(cat "$F")" 2>/dev/null; then
  pid=$(cat "$F"); kill "$pid"
  for i in $(seq 40); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
fi
rm -f "$F"
