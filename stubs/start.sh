#!/usr/bin/env bash
# Stand-in start: brings up the PostgreSQL stand-in, loads the schema and sample rows once,
# builds, and runs the menu stand-in, which opens the stock ledger. Arguments: [item code].
set -e
cd "$(dirname "$0")/.."
. stubs/pg.sh
if [ -z "$(psql -d postgres -Atc "select 1 from pg_database where datname='icledger'")" ]; then
    createdb icledger
    psql -q -d icledger -f db/schema.sql -f stubs/isnull.sql -f stubs/sample.sql
fi
dotnet build -v q -nologo stubs/menu/Menu.vbproj
MONO_IOMAP=all exec mono stubs/menu/bin/Debug/net48/Menu.exe "$@"
