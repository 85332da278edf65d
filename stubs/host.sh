#!/bin/bash
# Stand-in for the Windows machine TalvoZo runs on: devices folder, POS for .NET registry value,
# printers (CUPS queues), SQL Server and the Ixrinix service on loopback ports, cmd.exe on PATH.
# Usage: host.sh up | down | test | run
set -eo pipefail
REPO=$(cd "$(dirname "$0")/.." && pwd)
RUN="${TALVOZO_RUN:-$REPO/.run}"
# The tests empty the tables: they get a shop of their own.
[ "$1" = test ] && RUN=$RUN/test
DEV=$RUN/devices
SQL_PORT=${TALVOZO_SQL_PORT:-14330}
IXR_PORT=${TALVOZO_IXR_PORT:-18080}
SQL_EXE=$REPO/stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe
IXR_EXE=$REPO/stubs/IxrinixService/bin/Debug/net48/IxrinixServiceStandIn.exe
IXR_URL=http://localhost:$IXR_PORT/Service1.svc
export MONO_IOMAP=all TALVOZO_DEVICES=$DEV TALVOZO_DATA=$RUN/data PATH=$REPO/stubs/bin:$PATH
cd "$REPO"

# wait_for <what> <command...>: run the command until it succeeds, 30 s at most
wait_for() {
    local what=$1 i
    shift
    for i in $(seq 300); do
        "$@" >/dev/null 2>&1 && return 0
        sleep 0.1
    done
    echo "host.sh: $what does not answer" >&2
    exit 1
}
running() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }
cups_up() { [ "$(lpstat -r)" = 'scheduler is running' ]; }
port_open() { (exec 3<>"/dev/tcp/localhost/$1"); }

# start <name> <exe> <args...>: the exe under mono in the background, pid in $RUN/<name>.pid
start() {
    local name=$1
    shift
    [ -f "$1" ] || { echo "host.sh: $1 is not built" >&2; exit 1; }
    running "$RUN/$name.pid" && return 0
    mono "$@" >"$RUN/$name.log" 2>&1 &
    echo $! >"$RUN/$name.pid"
}

# stop <pidfile>: end that process and wait for it
stop() {
    local pid i
    [ -f "$1" ] || return 0
    pid=$(cat "$1")
    if kill "$pid" 2>/dev/null; then
        for i in $(seq 100); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
    fi
    rm -f "$1"
}

up() {
    mkdir -p "$DEV" "$RUN/data"
    local reg="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/posfor.net"
    mkdir -p "$reg"
    printf '<values>\n  <value name="Configuration" type="string">%s</value>\n</values>\n' "$DEV" >"$reg/values.xml"

    install -m 0700 "$REPO/stubs/cups/capture" /usr/lib/cups/backend/capture
    running /run/cups/cupsd.pid || cupsd
    wait_for cupsd cups_up
    local q
    for q in PNT1 PNT2 Default ${TALVOZO_QUEUES-Html1}; do
        lpadmin -p "$q" -E -v "capture:$DEV" -m raw 2>&1 | { grep -v 'deprecated' >&2 || true; }
    done
    lpadmin -d Default

    if [ ! -f "$RUN/data/Shop.db" ]; then
        mono "$SQL_EXE" --run "$RUN/data/Shop.db" src/Schema.sql
        if [ -f stubs/example.sql ]; then mono "$SQL_EXE" --run "$RUN/data/Shop.db" stubs/example.sql; fi
    fi
    start sql "$SQL_EXE" "$SQL_PORT" "$RUN/data"
    wait_for "SQL Server stand-in (see $RUN/sql.log)" port_open "$SQL_PORT"
    start ixr "$IXR_EXE" "$IXR_URL" "data source=localhost,$SQL_PORT;initial catalog=Shop;persist security info=False;user id=sa;password=;Connection Timeout=600;"
    wait_for "Ixrinix stand-in (see $RUN/ixr.log)" curl -s -o /dev/null "$IXR_URL"
}

down() {
    stop "$RUN/ixr.pid"
    stop "$RUN/sql.pid"
    stop /run/cups/cupsd.pid
}

case "$1" in
up) up ;;
down) down ;;
test)
    dotnet build TalvoZo.sln
    up
    rc=0
    xvfb-run -a mono tests/TalvoZo.Tests/bin/Debug/net48/TalvoZo.Tests.exe || rc=$?
    down
    exit $rc
    ;;
run)
    dotnet build TalvoZo.sln
    up
    rc=0
    cd src/bin/Debug/net48
    if [ -z "$DISPLAY" ]; then xvfb-run -a mono TalvoZo.exe || rc=$?; else mono TalvoZo.exe || rc=$?; fi
    cd "$REPO"
    down
    exit $rc
    ;;
*)
    echo "usage: $0 up|down|test|run" >&2
    exit 2
    ;;
esac
