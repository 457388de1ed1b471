#!/usr/bin/env bash
# Builds every part, starts the stand-ins in stubs/, runs every test (under Xvfb, for the Windows Forms part) and the
# orders client example, stops the stand-ins.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build BackEnd.slnx
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll &
mono stubs/OrdersService/bin/Debug/net48/OrdersService.exe &
trap 'kill $(jobs -p) 2>/dev/null' EXIT
for port in 1433 8090; do
  for i in $(seq 100); do (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done
xvfb-run -a dotnet test BackEnd.slnx --no-build
mono examples/OrdersBulkClient/bin/Debug/net48/OrdersBulkClient.exe http://127.0.0.1:8090/
