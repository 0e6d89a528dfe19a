#!/usr/bin/env bash
# Builds both programs and all stand-ins, starts the SQL Server stand-in and runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
bash stubs/SqlServer/start.sh stop
bash stubs/SqlServer/start.sh neu
dotnet test tests/EDKB14.Tests/EDKB14.Tests.vbproj
