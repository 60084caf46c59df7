# Stand-in database server (sourced by stubs/start.sh, tests/run.sh and .ci/run): PostgreSQL in
# place of SQL Server, a cluster of this project's own on 127.0.0.1, started when none answers.
export PGHOST=127.0.0.1 PGPORT=${PGPORT:-5433} PGUSER=postgres
PGDIR=${PGDIR:-/tmp/icviewldgr-pg}
asdb() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
if ! pg_isready -q; then
    if [ ! -s "$PGDIR/PG_VERSION" ]; then
        mkdir -p "$PGDIR"
        [ "$(id -u)" != 0 ] || chown postgres "$PGDIR"
        asdb /usr/lib/postgresql/15/bin/initdb -D "$PGDIR" -A trust -U postgres >/dev/null
    fi
    asdb /usr/lib/postgresql/15/bin/pg_ctl -D "$PGDIR" -l "$PGDIR/log" -w \
        -o "-p $PGPORT -k $PGDIR -c listen_addresses=127.0.0.1" start >/dev/null
fi
