#!/usr/bin/env bash
# Stops the SQL Server stand-in that start.sh started (the KDC is left running).
here=$(cd "$(dirname "$0")" && pwd)
[ -f "$here/server.pid" ] && kill "$(cat "$here/server.pid")" 2>/dev/null
rm -f "$here/server.pid"
