#!/usr/bin/env bash
# Builds every part and runs all tests: starts a private PostgreSQL cluster on 127.0.0.1:5432
# (unless one answers there already) with the ODBC settings of stubs/odbc, runs the tests under
# Xvfb and Mono, then stops the cluster it started. ./test.sh [project] tests one project only.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
export ODBCSYSINI="$root/stubs/odbc" ODBCINI="$root/stubs/odbc/odbc.ini" MONO_IOMAP=all
export PGHOST=127.0.0.1 PGPORT=5432 PGUSER=postgres
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
pgdata=""
if ! "$pgbin/pg_isready" -q -h 127.0.0.1 -p 5432; then
  pgdata=$(mktemp -d /tmp/security-pg.XXXXXX)
  chown postgres "$pgdata"
  runuser -u postgres -- "$pgbin/initdb" -A trust -U postgres -D "$pgdata" >/dev/null
  runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -l "$pgdata/log" -w \
    -o "-c listen_addresses=127.0.0.1 -p 5432 -k $pgdata" start >/dev/null
fi
stop() { [ -z "$pgdata" ] || runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -m fast stop >/dev/null; }
trap stop EXIT
target=${1:-Security.sln}
log=$(mktemp)
dotnet build "$target" -nologo -v q
set +e
xvfb-run -a dotnet test "$target" --no-build -nologo 2>&1 | tee "$log"
status=${PIPESTATUS[0]}
set -e
awk '/^(Passed!|Failed!)/ { for (i = 1; i <= NF; i++) { if ($i == "Failed:") f += $(i+1)+0; if ($i == "Passed:") p += $(i+1)+0 } }
     END { printf "%d passed, %d failed\n", p, f }' "$log"
exit "$status"
