#!/bin/bash
# Builds the stand-in for the Microsoft Access ODBC driver (access-odbc.c, on Debian's SQLite ODBC
# driver) and registers it with unixODBC as "Microsoft Access Driver (*.mdb)"; safe to run again.
# Needs the packages unixodbc, unixodbc-dev, libsqliteodbc and gcc.
set -e
cd "$(dirname "$0")"
NAME="Microsoft Access Driver (*.mdb)"
SQLITEODBC=$(dpkg -L libsqliteodbc | grep '/libsqlite3odbc\.so$' | head -1)
gcc -shared -fPIC -O2 -Wall -o libaccessodbc.so access-odbc.c -DSQLITEODBC="\"$SQLITEODBC\"" \
    -Wl,--no-as-needed "$SQLITEODBC" -Wl,-rpath,"$(dirname "$SQLITEODBC")" -ldl
# Registered anew each time, so the entry names this build and its usage count stays 1.
while odbcinst -q -d -n "$NAME" >/dev/null 2>&1; do odbcinst -u -d -n "$NAME" >/dev/null || break; done
printf '[%s]\nDescription=Stand-in on SQLite (stubs/access-odbc)\nDriver=%s\n' "$NAME" "$PWD/libaccessodbc.so" \
    | odbcinst -i -d -r >/dev/null
echo "Registered \"$NAME\": $PWD/libaccessodbc.so"
