#!/usr/bin/env bash
# Builds both programs and all stand-ins, starts the SQL Server stand-in and runs all tests.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
bash stubs/SqlServer/start.sh stop
bash stubs/SqlServer/start.sh neu
ausgabe=$(mktemp)
rc=0
dotnet test tests/EDKB14.Tests/EDKB14.Tests.vbproj | tee "$ausgabe" || rc=$?
zeile=$(grep -E "Failed: +[0-9]+, Passed: +[0-9]+" "$ausgabe" | tail -1 || true)
[ -n "$zeile" ] && echo "$(sed -E 's/.*Passed: +([0-9]+).*/\1/' <<<"$zeile") passed, $(sed -E 's/.*Failed: +([0-9]+).*/\1/' <<<"$zeile") failed"
exit $rc
