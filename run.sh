#!/usr/bin/env bash
# ./run.sh start: starts PostgreSQL (a cluster of its own under /tmp/coldabgleich), the database
# coldabgleich (schema src/Coldabgleich.sql, loaded when it is created) and the SQL Server
# stand-in from stubs/ on 127.0.0.1:14330, then ColdAbgleich under Mono.
# ./run.sh test: the same with a new database coldabgleich_test that holds tests/data.sql, then
# the tests. Both stop what they started when they end.
set -euo pipefail
cd "$(dirname "$0")"
mode=${1:-start}
work=/tmp/coldabgleich
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -n 1)
export PGHOST=127.0.0.1 PGPORT=55432 PGUSER=postgres
mkdir -p "$work/scripts"
as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

if [ ! -d "$work/pg" ]; then
  mkdir "$work/pg"
  if [ "$(id -u)" = 0 ]; then chown postgres "$work/pg"; fi
  as_postgres "$pgbin/initdb" -D "$work/pg" -U postgres -A trust -E UTF8 --locale=C.UTF-8 > /dev/null
fi
as_postgres "$pgbin/pg_ctl" -D "$work/pg" -l "$work/pg/server.log" -w \
  -o "-p $PGPORT -c listen_addresses=127.0.0.1 -c unix_socket_directories=$work/pg" start > /dev/null
standin=
trap 'kill $standin 2> /dev/null || true; as_postgres "$pgbin/pg_ctl" -D "$work/pg" -m fast stop > /dev/null' EXIT

if [ "$mode" = test ]; then
  db=coldabgleich_test
  dropdb --if-exists $db
fi
db=${db:-coldabgleich}
if createdb $db 2> /dev/null; then
  psql -q -v ON_ERROR_STOP=1 -d $db -f src/Coldabgleich.sql
  if [ "$mode" = test ]; then psql -q -v ON_ERROR_STOP=1 -d $db -f tests/data.sql; fi
fi

dotnet build -v q -nologo stubs/SqlServerStandIn.vbproj
dotnet stubs/bin/Debug/net10.0/SqlServerStandIn.dll 14330 "Host=$PGHOST;Port=$PGPORT;Username=$PGUSER;Database=$db" &
standin=$!
until (echo > /dev/tcp/127.0.0.1/14330) 2> /dev/null; do kill -0 $standin; sleep 0.2; done

# The program's paths use backslashes, its date fields expect dd.MM.yyyy.
display() {
  export MONO_IOMAP=all LANG=de_CH.UTF-8
  if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a -s "-screen 0 1024x768x24" "$@"; fi
}
if [ "$mode" = test ]; then
  dotnet build -v q -nologo tests/ColdAbgleich.Tests.vbproj
  display mono tests/bin/Debug/net48/ColdAbgleich.Tests.exe
else
  dotnet build -v q -nologo src/ColdAbgleich.vbproj
  display mono src/bin/Debug/net48/ColdAbgleich.exe
fi
