#!/usr/bin/env bash
# Stand-in for SQL Server (stubs/): stops what stubs/start.sh started.
run=/tmp/sqltool-standin
[ -f "$run/kdc.pid" ] && kill "$(cat "$run/kdc.pid")" 2>/dev/null && rm -f "$run/kdc.pid"
[ -f "$run/standin.pid" ] && kill "$(cat "$run/standin.pid")" 2>/dev/null && rm -f "$run/standin.pid"
if [ "$(id -u)" = 0 ]; then runuser -u postgres -- pg_ctl -D "$run/data" -m fast stop >/dev/null 2>&1; else pg_ctl -D "$run/data" -m fast stop >/dev/null 2>&1; fi
true
