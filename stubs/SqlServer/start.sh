#!/usr/bin/env bash
# Starts the SQL Server stand-in in the background unless something already listens on its port,
# then waits until it answers. Data folder: $WELLERIO_SQL_DATA (default /tmp/wellerio-sql).
here=$(cd "$(dirname "$0")" && pwd)
port=14333
if ! (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; then
  [ -f "$here/bin/Debug/SqlServerStandIn.dll" ] || dotnet build "$here" >/dev/null
  nohup dotnet "$here/bin/Debug/SqlServerStandIn.dll" --port $port --instance WELLERIO \
    --data "${WELLERIO_SQL_DATA:-/tmp/wellerio-sql}" >"${TMPDIR:-/tmp}/wellerio-sql.log" 2>&1 &
  for i in $(seq 1 60); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.5; done
fi
