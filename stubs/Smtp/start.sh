#!/usr/bin/env bash
# Starts the SMTP stand-in in the background unless something already listens on its port, then waits
# until it answers. Messages go to $WELLERIO_OFFICE_OUT as it is when started (default <temp>/office-out).
here=$(cd "$(dirname "$0")" && pwd)
port=2525
if ! (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; then
  [ -f "$here/bin/Debug/SmtpStandIn.dll" ] || dotnet build "$here" >/dev/null
  nohup dotnet "$here/bin/Debug/SmtpStandIn.dll" --port $port >"${TMPDIR:-/tmp}/wellerio-smtp.log" 2>&1 &
  for i in $(seq 1 60); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.5; done
fi
