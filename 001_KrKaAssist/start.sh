#!/bin/bash
# Starts KrKaAssist: registers the Access ODBC driver stand-in (stubs/access-odbc/setup.sh) when it is
# there, makes the main database file (appSettings SBMainDB in KrKaAssist.exe.config) from
# src/SBMainDB.sql with sqlite3 when there is none, and runs the program (under Xvfb without DISPLAY).
set -e
cd "$(dirname "$0")"
ROOT=..
BIN=src/bin/Debug/net48
[ -f "$BIN/KrKaAssist.exe" ] || dotnet build "$ROOT/KrKaAssist.sln" -nologo -v q
[ -f "$ROOT/stubs/access-odbc/setup.sh" ] && bash "$ROOT/stubs/access-odbc/setup.sh"
DB=$(sed -n 's/.*key="SBMainDB" value="\([^"]*\)".*/\1/p' "$BIN/KrKaAssist.exe.config")
case "$DB" in /*) ;; *) DB="$BIN/$DB" ;; esac
[ -f "$DB" ] || { sqlite3 "$DB" < src/SBMainDB.sql; echo "Made $DB from src/SBMainDB.sql"; }
export MONO_IOMAP=all
cd "$BIN"
if [ -z "$DISPLAY" ]; then exec xvfb-run -a mono KrKaAssist.exe "$@"; else exec mono KrKaAssist.exe "$@"; fi
