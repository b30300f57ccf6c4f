#!/usr/bin/env bash
# README's test command: starts what the tests need (a display, the SQL Server stand-in),
# runs every test with `dotnet test`, and stops what it started.
set -uo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
started_x=
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:91
  Xvfb :91 -screen 0 1280x800x24 >/dev/null 2>&1 & started_x=$!
  sleep 1
fi
running=
[ -f /tmp/sqltool-standin/standin.pid ] && kill -0 "$(cat /tmp/sqltool-standin/standin.pid)" 2>/dev/null && running=1
[ -n "$running" ] || "$top/stubs/start.sh" >/dev/null || { echo "the stand-in did not start"; exit 1; }
. /tmp/sqltool-standin/env
export MONO_IOMAP=all
dotnet test "$top/tests/SQLtool2005.Tests.vbproj" "$@"
rc=$?
[ -n "$running" ] || "$top/stubs/stop.sh"
[ -n "$started_x" ] && kill "$started_x"
exit $rc
