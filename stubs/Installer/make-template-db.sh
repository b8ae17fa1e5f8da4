#!/bin/sh
# Stand-in for the Windows installer's template database: builds Tab/DVPSDB.FDB, a Firebird 3
# file made from src/ZenneRix/NewDataScript.sql plus the drawer icons, through isql-fb on the
# local server (SYSDBA/masterkey, started by .ci/setup-firebird).
# Usage: make-template-db.sh <path.fdb>
set -e
[ $# -eq 1 ] || { echo "usage: $0 <path.fdb>" >&2; exit 2; }
here=$(cd "$(dirname "$0")" && pwd)
script="$here/NewDataScript.sql"
[ -f "$script" ] || script="$here/../../src/ZenneRix/NewDataScript.sql"
mkdir -p "$(dirname "$1")"
db=$(cd "$(dirname "$1")" && pwd)/$(basename "$1")
rm -f "$db"
# The server runs as its own user: it must be able to write the folder it creates the file in.
work=$(mktemp -d)
chmod 777 "$work"
trap 'rm -rf "$work"' EXIT
{
  echo "CREATE DATABASE 'localhost:$work/t.fdb' USER 'SYSDBA' PASSWORD 'masterkey' PAGE_SIZE 8192 DEFAULT CHARACTER SET UTF8;"
  cat "$script"
  cat "$here/drawericons.sql"
} > "$work/all.sql"
isql-fb -q -bail -i "$work/all.sql"
cp "$work/t.fdb" "$db"
chmod 666 "$db"
