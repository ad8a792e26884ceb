#!/bin/sh
# Stand-in for the tournament program's data folder: makes <folder>/tkw2002.mdb (tournament list)
# and <folder>/tn-01.mdb (tournament 1) as SQLite files, the format the OleDb stand-in opens,
# from tkw2002.sql and tn-01.sql beside this script. Existing files of those names are replaced.
# Needs the sqlite3 CLI (Debian package sqlite3).
# Usage: make-sample.sh <folder>
set -e
if [ $# -ne 1 ]; then
    echo "usage: $0 <folder>" >&2
    exit 2
fi
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$1"
for name in tkw2002 tn-01; do
    rm -f "$1/$name.mdb" "$1/$name.mdb-journal" "$1/$name.mdb-wal" "$1/$name.mdb-shm"
    sqlite3 -bail "$1/$name.mdb" < "$here/$name.sql"
done
echo "made $1/tkw2002.mdb and $1/tn-01.mdb"
