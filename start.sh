#!/usr/bin/env bash
# Starts one part with what it needs from stubs/:
#   start.sh 002        runs EDKB14.exe once (console batch over \tmp\edkb14\002\DSR)
#   start.sh 001        starts EDKB14WS.exe under mono-service (a batch every TimerIntervallInMinuten)
#   start.sh 001 stop   stops the service
# The SQL Server stand-in and the Distiller stand-in are started if they are not running.
set -euo pipefail
cd "$(dirname "$0")"
teil=${1:?002 oder 001}
export MONO_IOMAP=all
case $teil in
  002) projekt=EDKB14/src/EDKB14.vbproj; exe=EDKB14.exe ;;
  001) projekt=EDKB14WS/src/EDKB14WS.vbproj; exe=EDKB14WS.exe ;;
  *) echo "start.sh 002|001 [stop]" >&2; exit 2 ;;
esac
arbeit=/tmp/edkb14/$teil
bin=$(dirname "$projekt")/bin/Debug/net48
if [ "${2:-}" = stop ]; then
  [ -f "$arbeit/service.lock" ] && kill -TERM "$(cat "$arbeit/service.lock")"
  exit 0
fi
dotnet build "$projekt" -v q -nologo >/dev/null
bash stubs/SqlServer/start.sh
# The folders of Parameters.xml (\tmp\edkb14\<teil>\...), the separator sheet in WorkDir
mkdir -p "$arbeit"/{DSR,Work,PS/in,PDF/out,EDKB08,Log}
cp EDKB14/src/Trennblatt.pdf "$arbeit/Work/"
# Distiller's watched folders, for DistillerInOutDirs False and True
if [ ! -f "$arbeit/distiller.pid" ] || ! kill -0 "$(cat "$arbeit/distiller.pid")" 2>/dev/null; then
  ( bash stubs/Distiller/distiller.sh "$arbeit/PS" "$arbeit/PDF" & bash stubs/Distiller/distiller.sh "$arbeit/PS/in" "$arbeit/PDF/out" & wait ) >/dev/null 2>&1 &
  echo $! >"$arbeit/distiller.pid"
fi
if [ "$teil" = 002 ]; then
  cd "$bin" && mono "$exe"
else
  mono-service -l:"$arbeit/service.lock" -d:"$PWD/$bin" "$PWD/$bin/$exe"
  echo "EDKB14WS läuft (PID $(sleep 1; cat "$arbeit/service.lock")); stoppen mit: bash start.sh 001 stop"
fi
