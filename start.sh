#!/usr/bin/env bash
# Starts PostgreSQL (schema and seed rows), the EBT host stub and ObrefenEBTHostService;
# runs until stopped (Ctrl+C).
set -euo pipefail
cd "$(dirname "$0")"
. scripts/env.sh
need_mono
dotnet build src -c Release -nologo > /tmp/obrefen-build.log || { cat /tmp/obrefen-build.log; exit 1; }
dotnet build stubs/EBTHostStub -c Release -nologo > /tmp/obrefen-build.log || { cat /tmp/obrefen-build.log; exit 1; }
pg_up 55432
PIDS=""
trap 'kill $PIDS 2>/dev/null; pg_down' EXIT
trap 'exit 130' INT TERM
psql -h 127.0.0.1 -p 55432 -U postgres -q -v ON_ERROR_STOP=1 <<'SQL'
INSERT INTO systemparameter VALUES ('ebtstub', 'ebtstub-secret', 2, 10, 'http://127.0.0.1:58631/vtwicmanage/MISInterface');
INSERT INTO activesession (sessionid) VALUES ('6f1c2a9e-3b7d-4e15-9a0c-2d8e5f4b7a11');
SQL
mono stubs/EBTHostStub/bin/Release/net48/EBTHostStub.exe &
PIDS="$!"
mono src/bin/Release/net48/TALMEBEXObrefenEBTHostServices.exe &
PIDS="$PIDS $!"
wait
