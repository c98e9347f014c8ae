#!/usr/bin/env bash
# Installs what is missing (Debian's packages), builds the solution and runs every test under Mono,
# the windows on a virtual display.
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-sqlite4.0-cil sqlite3 xvfb xauth"
if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $packages >/dev/null
fi

dotnet build Parts.slnx
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1024x768x24" dotnet test Parts.slnx --no-build
