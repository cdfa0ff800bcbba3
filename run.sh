#!/usr/bin/env bash
# Builds and runs the project under Mono (see README.md).
#   ./run.sh test      build both parts, the stand-ins and the example, start the database stand-in, run every test, stop it
#   ./run.sh db        start the database stand-in (SQL Server on 127.0.0.1:14333, as 001's App.config says) until Ctrl+C
#   ./run.sh tool      start the reconcile tool (the database stand-in must be running)
#   ./run.sh example   run the library's example (the database stand-in must be running)
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all   # lets the code's backslash paths through
unset LC_ALL; export LANG=ja_JP.UTF-8   # the programs' own culture, ja-JP: dates read yyyy/MM/dd
export DOTNET_CLI_UI_LANGUAGE=en        # the SDK's messages stay English (.ci/run reads its summary)
PORT=14333
TOOL=001_ALTALIO7quavozoReconcileTool/src
EXAMPLE=002_SelrerixCommon64/example

natives() {
  mkdir -p stubs/native/out
  gcc -shared -fPIC -o stubs/native/out/USER32.DLL stubs/native/user32.c
  gcc -shared -fPIC -o stubs/native/out/ROCKEY2.DLL stubs/native/rockey2.c
  gcc -shared -fPIC -o stubs/native/out/Selrerix.Link64.dll stubs/native/link64.c
}

start_db() {
  dotnet build -v q -nologo stubs/SqlServerStub/SqlServerStub.vbproj
  dotnet stubs/SqlServerStub/bin/Debug/net10.0/SqlServerStub.dll "$PORT" &
  DB_PID=$!
  trap 'kill $DB_PID 2>/dev/null || true' EXIT
  for _ in $(seq 60); do
    (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null && return 0
    sleep 0.5
  done
  echo "the database stand-in did not start" >&2; exit 1
}

case "${1:-}" in
  test)
    natives
    dotnet build -v q -nologo "$EXAMPLE/Example.vbproj"
    start_db
    xvfb-run -a dotnet test tests/Tests.vbproj
    ;;
  db)
    start_db
    wait "$DB_PID"
    ;;
  tool)
    natives
    dotnet build -v q -nologo "$TOOL/App.vbproj"
    cd "$TOOL/bin/Debug/net48" && mono App.exe
    ;;
  example)
    natives
    dotnet build -v q -nologo "$EXAMPLE/Example.vbproj"
    cd "$EXAMPLE/bin/Debug/net48" && mono Example.exe
    ;;
  *)
    sed -n '2,6p' "$0"; exit 2
    ;;
esac
