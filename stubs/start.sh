#!/usr/bin/env bash
# Stand-in for SQL Server (stubs/): starts PostgreSQL in its own data folder on loopback, loads
# catalog.sql into template1 and postgres, creates master and the sample database, the login
# (sa / StandIn2005, for the stand-in only), then the stand-in itself (TDS on 1433 and 14330,
# Browser on UDP 127.0.0.1:1434). Stop it all with stubs/stop.sh.
# Windows sign-in: a Kerberos realm of its own on loopback (KDC on 127.0.0.1:60088) stands in for
# the Windows sign-in service; the user sqluser (PostgreSQL role sqluser) gets a ticket, and
# /tmp/sqltool-standin/env sets KRB5_CONFIG and KRB5CCNAME for the program and the tests.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run=/tmp/sqltool-standin
port=54329
as_pg() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }
psql_pg() { as_pg psql -h "$run" -p $port -U postgres -v ON_ERROR_STOP=1 -q "$@"; }

if [ ! -f "$run/data/PG_VERSION" ]; then
  mkdir -p "$run"; [ "$(id -u)" = 0 ] && chown postgres "$run"
  as_pg initdb -D "$run/data" -U postgres --auth-local=trust --auth-host=scram-sha-256 -E UTF8 --locale=C.UTF-8 >"$run/initdb.log"
  fresh=1
fi
as_pg pg_ctl -D "$run/data" status >/dev/null || as_pg pg_ctl -D "$run/data" -l "$run/postgres.log" -w \
  -o "-p $port -k $run -c listen_addresses=127.0.0.1" start >/dev/null
export KRB5_CONFIG=$run/krb5.conf KRB5_KDC_PROFILE=$run/kdc.conf KRB5CCNAME=FILE:$run/krb5cc
if [ ! -f "$run/service.keytab" ]; then
  printf '[libdefaults]\n default_realm = SQLTOOL.TEST\n dns_lookup_kdc = false\n rdns = false\n dns_canonicalize_hostname = false\n[realms]\n SQLTOOL.TEST = {\n  kdc = 127.0.0.1:60088\n }\n[domain_realm]\n localhost = SQLTOOL.TEST\n' >"$KRB5_CONFIG"
  printf '[kdcdefaults]\n kdc_ports = 60088\n kdc_tcp_ports = 60088\n[realms]\n SQLTOOL.TEST = {\n  database_name = %s/principal\n  key_stash_file = %s/stash\n }\n' "$run" "$run" >"$KRB5_KDC_PROFILE"
  kdb5_util create -s -r SQLTOOL.TEST -P "$(head -c 12 /dev/urandom | base64)" >/dev/null
  kadmin.local -q "addprinc -pw sqluser2005 sqluser" >/dev/null 2>&1
  # the names SqlClient under Mono asks for: the default instance, and host:instance
  for spn in MSSQLSvc/localhost MSSQLSvc/localhost:sql2000; do
    kadmin.local -q "addprinc -randkey $spn" >/dev/null 2>&1
    kadmin.local -q "ktadd -k $run/service.keytab $spn" >/dev/null 2>&1
  done
fi
[ -f "$run/kdc.pid" ] && kill -0 "$(cat "$run/kdc.pid")" 2>/dev/null || krb5kdc -P "$run/kdc.pid"
echo sqluser2005 | kinit sqluser >/dev/null
printf 'export KRB5_CONFIG=%s KRB5CCNAME=%s\n' "$KRB5_CONFIG" "$KRB5CCNAME" >"$run/env"

if [ -n "${fresh:-}" ]; then
  psql_pg -d template1 -f "$here/catalog.sql"
  psql_pg -d postgres -f "$here/catalog.sql"
  psql_pg -d postgres -c "CREATE ROLE sa LOGIN PASSWORD 'StandIn2005'" -c "CREATE ROLE sqluser LOGIN" -c "CREATE DATABASE master" -c "CREATE DATABASE sample"
  psql_pg -d sample -f "$here/sample.sql"
fi

[ -f "$run/standin.pid" ] && kill "$(cat "$run/standin.pid")" 2>/dev/null && sleep 0.5
dotnet build "$here/SqlServerStandIn.vbproj" -c Release -o "$run/bin" -v q -nologo >"$run/build.log"
KRB5_KTNAME=$run/service.keytab nohup dotnet "$run/bin/SqlServerStandIn.dll" "$here/standin.json" >"$run/standin.log" 2>&1 &
echo $! >"$run/standin.pid"
for i in $(seq 50); do grep -q "^browser" "$run/standin.log" 2>/dev/null && break; sleep 0.2; done
cat "$run/standin.log"
