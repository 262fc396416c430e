#!/bin/bash
# Sets up the stand-in web server (stubs/server) that replaces the servers the program calls at fixed
# addresses. Run as root.
#   bash stubs/setup.sh <data-folder>   /etc/hosts entries, local CA + server certificate (trusted by
#                                       Mono), build, (re)start the server on 127.0.0.1:80 and :443
#   bash stubs/setup.sh stop            stop the server
# Keys, certificates, pid file and log go to stubs/server/obj/stub (generated here, never committed).
set -e
SRV="$(cd "$(dirname "$0")/server" && pwd)"
ST="$SRV/obj/stub"
EXE="$SRV/bin/Release/net48/StubServer.exe"
HOSTS="downloads.example www.downloads.example www.groupdownloads.example www.sbcmsolutions.example
 www.updates-server.example www.nseindia.com ichart.finance.yahoo.com finance.yahoo.com
 download.finance.yahoo.com quote.yahoo.com chartapi.finance.yahoo.com finance.google.com charting.bseindia.com"

stop_server() {
  if [ -f "$ST/server.pid" ]; then
    kill "$(cat "$ST/server.pid")" 2>/dev/null || true
    rm -f "$ST/server.pid"
  fi
  # A server started from another checkout holds the ports too.
  pkill -f "StubServer.exe" 2>/dev/null || true
}

if [ "$1" = "stop" ]; then stop_server; exit 0; fi
[ -n "$1" ] || { echo "usage: bash $0 <data-folder> | stop" >&2; exit 2; }
mkdir -p "$1" "$ST"
DATA="$(cd "$1" && pwd)"

# 1. The fixed host names resolve to this machine (appended, as /etc/hosts may be a mount).
for h in $HOSTS; do
  grep -qE "^127\.0\.0\.1[[:space:]]+$h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts
done

# 2. A local CA and a server certificate for all the names; the CA trusted system-wide and by Mono.
if [ ! -f "$ST/server.pfx" ]; then
  SAN="subjectAltName=$(printf 'DNS:%s,' $HOSTS | sed 's/,$//')"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=Meta-Data stub CA $(date +%s)" \
    -keyout "$ST/ca.key" -out "$ST/ca.crt" 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -subj "/CN=downloads.example" \
    -keyout "$ST/server.key" -out "$ST/server.csr" 2>/dev/null
  printf '%s\nbasicConstraints=CA:FALSE\nextendedKeyUsage=serverAuth\n' "$SAN" > "$ST/server.ext"
  openssl x509 -req -in "$ST/server.csr" -CA "$ST/ca.crt" -CAkey "$ST/ca.key" -CAcreateserial \
    -days 825 -extfile "$ST/server.ext" -out "$ST/server.crt" 2>/dev/null
  openssl pkcs12 -export -in "$ST/server.crt" -inkey "$ST/server.key" -out "$ST/server.pfx" -passout pass:stub \
    -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
fi
CA=/usr/local/share/ca-certificates/metadata-stub-ca.crt
if ! cmp -s "$ST/ca.crt" "$CA"; then
  cp "$ST/ca.crt" "$CA"
  update-ca-certificates >/dev/null 2>&1
  cert-sync --quiet /etc/ssl/certs/ca-certificates.crt >/dev/null
fi

# 3. Build the server if it is missing or older than its source.
if [ ! -f "$EXE" ] || [ "$SRV/StubServer.vb" -nt "$EXE" ]; then
  dotnet build -nologo -v q -c Release "$SRV/StubServer.vbproj" >/dev/null
fi

# 4. (Re)start it on this data folder and wait until both ports answer.
stop_server
sleep 0.5
nohup mono "$EXE" "$DATA" "$ST/server.pfx" stub >"$ST/server.log" 2>&1 &
echo $! > "$ST/server.pid"
for i in $(seq 1 60); do
  if (exec 3<>/dev/tcp/127.0.0.1/80) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/443) 2>/dev/null; then
    echo "stub server running (pid $(cat "$ST/server.pid"), data $DATA, log $ST/server.log)"
    exit 0
  fi
  sleep 0.5
done
echo "stub server did not start:" >&2; cat "$ST/server.log" >&2; exit 1
