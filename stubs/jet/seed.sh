#!/usr/bin/env bash
# Makes the Jet stand-in's databases (SQLite files) below the working folder, where the programs' fixed
# paths C:\Norlator\Mapping\mapping.mdb and E:\Norlator\VSM\Mapping\ws.mdb find them under
# MONO_IOMAP=all. A database that is there already is kept.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
seed() {
    mkdir -p "$(dirname "$1")"
    [ -f "$1" ] || sqlite3 "$1" < "$here/$2"
}
seed C:/Norlator/Mapping/mapping.mdb mapping.sql
seed E:/Norlator/VSM/Mapping/ws.mdb ws.sql
