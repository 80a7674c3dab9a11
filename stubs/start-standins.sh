#!/usr/bin/env bash
# Starts the stand-ins for the outside hosts the programs call, all on this machine. Run as root;
# installs nothing (.ci/run installs the packages); safe to run again.
# Each stand-in has its own section below: a start_<name> function that starts it and adds what
# the programs need to stubs/standins.env, which the start commands source.
set -euo pipefail

STUBS="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
STATE="${STANDIN_STATE:-/tmp/fenbenex-standins}"      # run-time data, logs and pid files
ENV_FILE="$STUBS/standins.env"
mkdir -p "$STATE"
ENV_LINES=()
add_env() { ENV_LINES+=("export $1"); export "$1"; }

wait_port() {   # host port seconds
    for _ in $(seq $(( $3 * 10 ))); do
        (exec 3<>"/dev/tcp/$1/$2") 2>/dev/null && return 0
        sleep 0.1
    done
    echo "nothing listens on $1:$2" >&2; return 1
}

# ---- SAP HANA: PostgreSQL behind a SQL-rewriting proxy, ODBC driver HDBODBC -------------------
# Login: SYSTEM / Manager1 (any host and port typed in File > Connect reach this machine).
HANA_PORT="${HANA_PORT:-30015}"       # the proxy, where the HANA clients connect
HANA_PG_PORT="${HANA_PG_PORT:-54315}" # PostgreSQL itself, 127.0.0.1 only
HANA_DB=hana

start_hana() {
    local pgbin data sock driver ini
    pgbin="$(ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -n 1 || true)"
    [ -n "$pgbin" ] || { echo "HANA stand-in: needs postgresql, unixodbc and odbc-postgresql (apt-get)" >&2; return 1; }
    data="$STATE/hana-pg"
    sock="$STATE/hana-pg-socket"
    install -d -o postgres -g postgres -m 700 "$data"
    install -d -o postgres -g postgres -m 755 "$sock"
    touch "$STATE/hana-pg.log" && chown postgres "$STATE/hana-pg.log"
    if [ ! -s "$data/PG_VERSION" ]; then
        runuser -u postgres -- "$pgbin/initdb" -D "$data" -U postgres --auth-local=peer \
            --auth-host=scram-sha-256 -E UTF8 --locale=C.UTF-8 >"$STATE/hana-initdb.log"
    fi
    if ! runuser -u postgres -- "$pgbin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
        runuser -u postgres -- "$pgbin/pg_ctl" -D "$data" -l "$STATE/hana-pg.log" -w start \
            -o "-p $HANA_PG_PORT -k $sock -c listen_addresses=127.0.0.1" >/dev/null
    fi
    psql() { PGOPTIONS='-c client_min_messages=warning' runuser -u postgres -- "$pgbin/psql" -h "$sock" -p "$HANA_PG_PORT" -U postgres -X -q -v ON_ERROR_STOP=1 "$@"; }
    if [ -z "$(psql -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$HANA_DB'")" ]; then
        psql -d postgres -c "CREATE DATABASE $HANA_DB"
    fi
    psql -d "$HANA_DB" <"$STUBS/hana/seed.sql"

    # The ODBC driver names the code asks for, both psqlODBC. A connection string with no Server
    # (the code sends SERVERNODE, which psqlODBC ignores) makes libpq use PGHOST/PGPORT.
    driver="$(ls /usr/lib/*/odbc/psqlodbcw.so /usr/lib/odbc/psqlodbcw.so 2>/dev/null | head -n 1 || true)"
    ini="$(odbcinst -j | sed -n 's/^DRIVERS\.*: //p')"
    touch "$ini"
    # psqlODBC reads its driver options from the section named as written after DRIVER=, braces
    # and all, so "{HDBODBC}" holds them (BOOLEAN as a bit, as HANA gives it).
    awk '/^\[/ { skip = ($0 ~ /^\[\{?HDBODBC(32)?\}?\]$/) } !skip' "$ini" >"$ini.new"
    for name in HDBODBC HDBODBC32; do
        printf '[%s]\nDescription=SAP HANA stand-in (psqlODBC to stubs/hana/hana-proxy.py)\nDriver=%s\n\n' \
            "$name" "$driver" >>"$ini.new"
        printf '[{%s}]\nDescription=psqlODBC options for DRIVER={%s}\nDebug=0\nCommLog=0\nBoolsAsChar=0\n\n' \
            "$name" "$name" >>"$ini.new"
    done
    mv "$ini.new" "$ini"

    if ! (exec 3<>"/dev/tcp/127.0.0.1/$HANA_PORT") 2>/dev/null; then
        setsid "$(command -v /usr/bin/python3 python3 | head -n 1)" "$STUBS/hana/hana-proxy.py" "127.0.0.1:$HANA_PORT" \
            "127.0.0.1:$HANA_PG_PORT" "$HANA_DB" >>"$STATE/hana-proxy.log" 2>&1 </dev/null &
        echo $! >"$STATE/hana-proxy.pid"
        wait_port 127.0.0.1 "$HANA_PORT" 10
    fi
    add_env "PGHOST=127.0.0.1"
    add_env "PGPORT=$HANA_PORT"
    add_env "HANA_STANDIN_SERVER=localhost:$HANA_PORT"
    echo "HANA stand-in: 127.0.0.1:$HANA_PORT (PostgreSQL $HANA_PG_PORT), login SYSTEM / Manager1"
}

start_hana

# ---- Update service ProductUpdater (SOAP) and its https://<host>/Download/... files ---------------
# updates.example, updater.example, downloads.example, updaterm10.fenbenex.com -> 127.0.0.1 (hosts),
# https with a local CA trusted by Mono; service URL (the programs' .config):
# http://updates.example/wsproductupdater/wsproductupdater.asmx. Contract and licence always refused.
start_productupdater() {
    PUS_HOME="$STATE/productupdater" bash "$STUBS/ProductUpdaterService/start.sh"
    add_env "PRODUCTUPDATER_STANDIN_FILES=$STATE/productupdater/files"
    add_env "PRODUCTUPDATER_STANDIN_REPORTS=$STATE/productupdater/reports.log"
}

start_productupdater

# ---- Windows: the drive root, the .NET Framework registration and the tools the programs launch ---
# The programs' "C:\" is $STATE/C: SYSTEMROOT names its Windows folder, from which 006's GetWinDrive
# takes the drive under Mono (no system folder). The tools are the logging stand-ins of stubs/tools,
# on PATH (regedit.exe, RegSvr32, msiexec.exe, cscript.exe, cmd, iexplore) and where the code looks:
# GACUTIL.exe in Program Files\FenbeNex\Bin, REGASM.exe and INSTALLUTIL.exe in the framework folder
# that HKLM\SOFTWARE\Microsoft\.NETFramework INSTALLROOT names (Mono's registry, written here).
WIN_ROOT="$STATE/C"
start_windows() {
    local fw="$WIN_ROOT/Windows/Microsoft.NET/Framework"
    local reg="${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft"
    # Names as Cls_NetCom spells them, case-sensitive here: Dir$(INSTALLROOT & "V4*"), value INSTALLROOT.
    mkdir -p "$fw/V4.0.30319" "$WIN_ROOT/Program Files/FenbeNex/Bin" "$reg/.netframework/assemblyfolders" \
        "$reg/net framework setup/ndp/v4/full"
    ln -sf "$STUBS/tools/REGASM.exe" "$STUBS/tools/INSTALLUTIL.exe" "$fw/V4.0.30319/"
    ln -sf "$STUBS/tools/GACUTIL.exe" "$WIN_ROOT/Program Files/FenbeNex/Bin/"
    printf '<values>\n<value name="INSTALLROOT"\ntype="string">%s/</value>\n</values>\n' "$fw" >"$reg/.netframework/values.xml"
    printf '<values>\n<value name="Release"\ntype="int">528040</value>\n</values>\n' >"$reg/net framework setup/ndp/v4/full/values.xml"
    add_env "SYSTEMROOT=$WIN_ROOT/Windows"
    add_env "WINTOOLS_STANDIN_LOG=$STATE/wintools.log"
    ENV_LINES+=("export PATH=\"$STUBS/tools:\$PATH\"")
    echo "Windows stand-in: drive $WIN_ROOT/, tools log $STATE/wintools.log"
}

start_windows

# ---- write the environment for the programs --------------------------------------------------
printf '%s\n' "# Written by stubs/start-standins.sh: source it before starting the programs." \
    "${ENV_LINES[@]}" >"$ENV_FILE"
cat "$ENV_FILE"
