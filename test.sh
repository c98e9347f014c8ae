#!/usr/bin/env bash
# Installs what is missing (Debian's packages), builds the solution and runs every test under Mono,
# the windows on a virtual display, with the SQL Server stand-in running on fresh databases.
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-sqlite4.0-cil sqlite3 xvfb xauth krb5-kdc krb5-admin-server krb5-user"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi

dotnet build Parts.slnx
data=$(mktemp -d)
bash stubs/sqlserver/start.sh "$data"
trap 'bash stubs/sqlserver/stop.sh; rm -rf "$data"' EXIT
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1024x768x24" dotnet test Parts.slnx --no-build
