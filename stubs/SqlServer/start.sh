#!/bin/bash
# Zastępczy SQL Server (stubs/SqlServer): start w tle, gdy nie działa; "stop" zatrzymuje.
# Przy pierwszym starcie tworzy bazę SubiektDemo z demo/schema.sql + demo/data.sql i wykonuje ZamowieniaGT/sql/*.sql.
# SQLSERVER_PORT (domyślnie Port z SqlServer.ini) i SQLSERVER_DANE (domyślnie stubs/SqlServer/dane) – własna instancja.
set -e
DIR="$(cd "$(dirname "$0")" && pwd)"
PORT="${SQLSERVER_PORT:-$(sed -n 's/^Port=\([0-9]*\).*/\1/p' "$DIR/SqlServer.ini")}"
DANE="${SQLSERVER_DANE:-$DIR/dane}"
PID="$DANE/sqlserver.pid"
mkdir -p "$DANE"

dziala() { (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null; }

if [ "$1" = "stop" ]; then
  [ -f "$PID" ] && kill "$(cat "$PID")" 2>/dev/null || true
  rm -f "$PID"
  exit 0
fi

if dziala; then echo "SqlServer działa na 127.0.0.1,$PORT"; exit 0; fi

EXE="${SQLSERVER_EXE:-$(ls -t "$DIR"/bin/*/net48/SqlServer.exe 2>/dev/null | head -1)}"
if [ -z "$EXE" ]; then
  dotnet build "$DIR/SqlServer.vbproj" -nologo -v q >/dev/null
  EXE="$DIR/bin/Debug/net48/SqlServer.exe"
fi

if [ ! -f "$DANE/SubiektDemo.db" ]; then
  ARGS=(--sqlite "$DIR/demo/schema.sql" --sqlite "$DIR/demo/data.sql")
  for f in "$DIR"/../../ZamowieniaGT/sql/*.sql; do [ -f "$f" ] && ARGS+=(--tsql "$f"); done
  if ! mono "$EXE" --dane "$DANE" --baza SubiektDemo "${ARGS[@]}"; then
    rm -f "$DANE"/SubiektDemo.db*
    echo "Nie udało się utworzyć bazy SubiektDemo" >&2; exit 1
  fi
fi

nohup mono "$EXE" --port "$PORT" --dane "$DANE" >>"$DANE/sqlserver.log" 2>&1 &
echo $! >"$PID"
for i in $(seq 1 100); do
  if dziala; then echo "SqlServer działa na 127.0.0.1,$PORT (log: $DANE/sqlserver.log)"; exit 0; fi
  kill -0 "$(cat "$PID")" 2>/dev/null || break
  sleep 0.2
done
echo "SqlServer nie wystartował, zob. $DANE/sqlserver.log" >&2
exit 1
