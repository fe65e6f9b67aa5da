#!/usr/bin/env bash
# Starts the example: loads its sample shop into the database that scripts/with-services.sh prepared, builds
# the host and runs it under Mono. Use: bash scripts/with-services.sh bash examples/Host/run.sh
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
mysql --socket="$POS_DB_SOCKET" -uroot "$POS_DB_NAME" < "$here/sample-data.sql"
dotnet build "$here/Host.vbproj" -nologo -v q
mono "$here/bin/Debug/net48/Host.exe"
