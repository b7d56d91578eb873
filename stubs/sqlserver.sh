#!/usr/bin/env bash
# Stand-in for Microsoft SQL Server (see stubs/SqlServer): a throwaway Kerberos realm for
# integrated security and the TDS server on 127.0.0.1:1433 over SQLite files.
#   sqlserver.sh start        set up the realm, get a ticket, build and start; prints the env
#   sqlserver.sh stop         stop the server and the KDC
#   sqlserver.sh env          print the export lines the programs run with (eval them)
#   sqlserver.sh run DB FILE  run FILE's batches (split on GO lines) in database DB
# State (realm, ticket cache, databases, logs): $SQLSERVER_STATE, default ~/.cache/sqlserver-stub.
# Needs Debian's krb5-kdc, krb5-admin-server and krb5-user, and the dotnet SDK.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
state=${SQLSERVER_STATE:-$HOME/.cache/sqlserver-stub}
kport=${SQLSERVER_KDC_PORT:-18888}
realm=SQLSTUB.LOCAL
k=$state/krb5
data=$state/data
dll=$state/bin/SqlServer.dll
user=$(id -un)
export KRB5_CONFIG=$k/krb5.conf KRB5_KDC_PROFILE=$k/kdc.conf KRB5CCNAME=FILE:$k/ccache
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1

envlines() {
  echo "export KRB5_CONFIG=$KRB5_CONFIG"
  echo "export KRB5_KDC_PROFILE=$KRB5_KDC_PROFILE"
  echo "export KRB5CCNAME=$KRB5CCNAME"
}

alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null; }

waitport() {
  for _ in $(seq 1 300); do
    (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
    sleep 0.1
  done
  echo "nothing answers on 127.0.0.1:$1" >&2
  return 1
}

realm() {
  mkdir -p "$k"
  [ -f "$k/principal" ] && return 0
  cat > "$KRB5_CONFIG" <<EOF
[libdefaults]
    default_realm = $realm
    dns_lookup_realm = false
    dns_lookup_kdc = false
    rdns = false
    forwardable = true
    udp_preference_limit = 1
[realms]
    $realm = {
        kdc = 127.0.0.1:$kport
    }
[domain_realm]
    localhost = $realm
EOF
  cat > "$KRB5_KDC_PROFILE" <<EOF
[kdcdefaults]
    kdc_listen = 127.0.0.1:$kport
    kdc_tcp_listen = 127.0.0.1:$kport
[realms]
    $realm = {
        database_name = $k/principal
        key_stash_file = $k/stash
        acl_file = $k/kadm5.acl
    }
[logging]
    kdc = FILE:$k/kdc.log
    default = FILE:$k/krb5.log
EOF
  : > "$k/kadm5.acl"
  kdb5_util -r "$realm" create -s -P "$(head -c 24 /dev/urandom | base64)" > /dev/null
  for p in "$user" MSSQLSvc/localhost MSSQLSvc/localhost:1433; do
    kadmin.local -r "$realm" -q "addprinc -randkey $p" 2>&1 | grep -v -e "^Authenticating" -e "No policy" -e "created\.$" || true
  done
  kadmin.local -r "$realm" -q "ktadd -k $k/user.keytab $user" > /dev/null
}

build() {
  if [ ! -f "$dll" ] || [ -n "$(find "$here/SqlServer" -maxdepth 1 \( -name '*.cs' -o -name '*.csproj' \) -newer "$dll")" ]; then
    dotnet build "$here/SqlServer/SqlServer.csproj" -c Release -o "$state/bin" -nologo -v q > "$state/build.log" 2>&1 \
      || { cat "$state/build.log" >&2; return 1; }
  fi
}

server() { dotnet "$dll" --data "$data" "$@"; }

start() {
  mkdir -p "$state" "$data"
  realm
  if ! alive "$k/kdc.pid"; then
    krb5kdc -r "$realm" -P "$k/kdc.pid"
    waitport "$kport"
  fi
  kinit -k -t "$k/user.keytab" "$user"
  build
  schema=$here/../002_TalmeRen/src/SLISM.sql
  if [ -f "$schema" ] && ! server --exists SLISM; then
    echo "CREATE DATABASE SLISM" > "$state/create.sql"
    server --run master "$state/create.sql"
    server --run SLISM "$schema"
  fi
  if ! alive "$state/server.pid"; then
    nohup dotnet "$dll" --data "$data" > "$state/server.log" 2>&1 &
    echo $! > "$state/server.pid"
    waitport 1433
  fi
  envlines > "$state/env"
  envlines
}

stop() {
  for f in "$state/server.pid" "$k/kdc.pid"; do
    if alive "$f"; then kill "$(cat "$f")"; fi
    rm -f "$f"
  done
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  env) envlines ;;
  run) mkdir -p "$data"; build; server --run "$2" "$3" ;;
  *) echo "usage: $0 start|stop|env|run DB FILE" >&2; exit 2 ;;
esac
