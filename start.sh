#!/usr/bin/env bash
# Starts one program with Mono: ./start.sh 001_Ch3CBOandGridwithDataTier  or  ./start.sh 002_Ch3GridV1
# It builds the program, then starts the SQL Server stand-in on 127.0.0.1:1433 with the database
# file Cottages.db here, unless something listens on that port already.
set -e
cd "$(dirname "$0")"
dotnet build -v q -nologo "$1/src" >/dev/null
dotnet build -v q -nologo stubs/SqlServerStandIn >/dev/null
if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
  mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe 1433 Cottages.db &
  until (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; do sleep 0.2; done
fi
exec mono "$1/src/bin/Debug/net48/$(basename "$1"/src/*.vbproj .vbproj).exe"
