#!/usr/bin/env bash
# Builds every part, starts the stand-ins in stubs/, runs every test (under Xvfb, for the Windows Forms part), stops the stand-ins.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build BackEnd.slnx
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll &
trap 'kill $(jobs -p) 2>/dev/null' EXIT
for port in 1433; do
  for i in $(seq 100); do (echo > /dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done
xvfb-run -a dotnet test BackEnd.slnx --no-build
