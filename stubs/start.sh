#!/usr/bin/env bash
# Starts WeldeRix on the current DISPLAY with its stand-ins: the seeded database stand-in on this
# machine (port WELDERIX_DB_PORT, 9000 unless set), the printer and Outlook.
set -e
cd "$(dirname "$0")/.."
. stubs/setup.sh
dotnet build src -c Release -nologo -v quiet
start_database "${WELDERIX_DB_PORT:-9000}"
trap 'kill $database' EXIT
mono src/bin/Release/net48/WeldeRix.exe
