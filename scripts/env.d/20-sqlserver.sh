# SQL Server stand-in: starts a private PostgreSQL cluster and the TDS server (bin/SqlServer) in front of it.
# Sourced by scripts/env.sh after the build; safe to source twice. `bash scripts/env.d/20-sqlserver.sh stop` stops both;
# `... reset [DbName ...]` rebuilds those databases (all when none is named) from their schema files and starts again.
# Exports SQLSERVER_STANDIN, a SqlClient connection string without a database (add ";Database=Pap05DB" etc.).
_sqlsrv() {
  local root conf pgbin data port lport as log i
  root="$(cd "$(dirname "${BASH_SOURCE[0]}")/../.." && pwd)"
  conf="$root/stubs/SqlServer/settings.ini"
  _sqlsrv_get() { sed -n "s/^$1=//p" "$conf" | tr -d '\r'; }
  pgbin="$(ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -n 1)"
  data="$(_sqlsrv_get PgDataDir)"; port="$(_sqlsrv_get PgPort)"; lport="$(_sqlsrv_get ListenPort)"
  # PostgreSQL refuses to run as root: as root the cluster belongs to the postgres user
  as=""; [ "$(id -u)" = 0 ] && as="runuser -u postgres --"
  if [ "$1" = stop ] || [ "$1" = reset ]; then
    [ -f "$data/tds.pid" ] && kill "$(cat "$data/tds.pid")" 2>/dev/null && sleep 0.5
    rm -f "$data/tds.pid"
  fi
  if [ "$1" = stop ]; then
    [ -f "$data/postmaster.pid" ] && $as "$pgbin/pg_ctl" -D "$data" -m fast -w stop >/dev/null
    return 0
  fi
  if [ ! -s "$data/PG_VERSION" ]; then
    mkdir -p "$data"; [ -n "$as" ] && chown postgres "$data"
    $as "$pgbin/initdb" -D "$data" -U "$(_sqlsrv_get PgUser)" --auth=trust -E UTF8 --locale=C.UTF-8 >"$data/../jalnorex-initdb.log" 2>&1 \
      || { echo "sqlserver: initdb failed, see $data/../jalnorex-initdb.log" >&2; return 1; }
  fi
  if ! $as "$pgbin/pg_ctl" -D "$data" status >/dev/null 2>&1; then
    $as "$pgbin/pg_ctl" -D "$data" -l "$data/server.log" -w \
      -o "-p $port -c listen_addresses=$(_sqlsrv_get PgHost) -k $data" start >/dev/null \
      || { echo "sqlserver: PostgreSQL did not start, see $data/server.log" >&2; return 1; }
  fi
  # a start that built only its own program (scripts/run-tool.sh) has not built the stand-in yet
  [ -f "$root/bin/SqlServer/SqlServerStandIn.dll" ] || dotnet build "$root/stubs/SqlServer/SqlServer.vbproj" -nologo -v:q -clp:NoSummary >/dev/null || return 1
  if [ "$1" = reset ]; then shift; dotnet "$root/bin/SqlServer/SqlServerStandIn.dll" "$conf" reset "$@" || return 1; fi
  if ! (exec 3<>"/dev/tcp/$(_sqlsrv_get ListenAddress)/$lport") 2>/dev/null; then
    log="$root/bin/SqlServer/server.log"
    nohup dotnet "$root/bin/SqlServer/SqlServerStandIn.dll" "$conf" >"$log" 2>&1 </dev/null &
    echo $! >"$data/tds.pid"
    # it listens once the databases are built from their schema files
    for i in $(seq 1 600); do
      (exec 3<>"/dev/tcp/$(_sqlsrv_get ListenAddress)/$lport") 2>/dev/null && break
      kill -0 "$(cat "$data/tds.pid")" 2>/dev/null || { echo "sqlserver: the stand-in stopped, see $log" >&2; return 1; }
      sleep 0.2
    done
  fi
  export SQLSERVER_STANDIN="Server=$(_sqlsrv_get ListenAddress),$lport;User ID=$(_sqlsrv_get SqlUser);Password=$(_sqlsrv_get SqlPassword)"
}
_sqlsrv "$@"
