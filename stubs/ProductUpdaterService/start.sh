#!/bin/bash
# Starts the stand-in for the maker's update web service ProductUpdater and its
# https://<host>/Download/... file downloads (ProductUpdaterService.cs), as root, idempotent:
#  - the host names the programs call resolve to 127.0.0.1 (/etc/hosts);
#  - a local CA, trusted by the system and by Mono (update-ca-certificates, cert-sync), signs the
#    https certificate of those names;
#  - the service answers SOAP on http://<host>/wsproductupdater/wsproductupdater.asmx and files on
#    http(s)://<host>/Download/<id>/<item>.zip, from $PUS_HOME/files (list.xml + files, seeded from
#    files/ here; ralvaRix.exe, RalvaRixRenew.exe and the WSH interop are links into bin/), and
#    appends the reports it is sent to $PUS_HOME/reports.log.
# Called from stubs/start-standins.sh. PUS_HOME defaults to $STANDIN_STATE/productupdater.
set -e
HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
REPO=$(cd "$HERE/../.." && pwd)
RUN=${PUS_HOME:-${STANDIN_STATE:-/tmp/fenbenex-standins}/productupdater}
HOSTS="updates.example updater.example downloads.example updaterm10.fenbenex.com"

for h in $HOSTS; do
    grep -qE "^127\.0\.0\.1[[:space:]]+(.*[[:space:]])?$h([[:space:]]|$)" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts
done

mkdir -p "$RUN/tls" "$RUN/config/.mono/httplistener" "$RUN/files"
cd "$RUN/tls"
if [ ! -f server.pem ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -keyout ca.key -out ca.pem -days 3650 \
        -subj "/CN=ProductUpdater stand-in CA $(date +%s)" \
        -addext "basicConstraints=critical,CA:TRUE" -addext "keyUsage=critical,keyCertSign,cRLSign" 2>/dev/null
    openssl req -newkey rsa:2048 -nodes -keyout server.key -out server.csr -subj "/CN=updates.example" 2>/dev/null
    { echo -n "subjectAltName=DNS:localhost,IP:127.0.0.1"; for h in $HOSTS; do echo -n ",DNS:$h"; done; echo
      echo "basicConstraints=CA:FALSE"; echo "extendedKeyUsage=serverAuth"; } > server.ext
    openssl x509 -req -in server.csr -CA ca.pem -CAkey ca.key -CAcreateserial -days 3650 -extfile server.ext -out server.pem 2>/dev/null
fi
CA_SYS=/usr/local/share/ca-certificates/productupdater-standin-ca.crt
if ! cmp -s ca.pem "$CA_SYS"; then
    cp ca.pem "$CA_SYS"
    update-ca-certificates >/dev/null 2>&1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
# Mono's HttpListener reads the https certificate and key of port 443 from here.
openssl x509 -in server.pem -outform DER -out "$RUN/config/.mono/httplistener/443.cer"
openssl rsa -in server.key -outform PVK -pvk-none -out "$RUN/config/.mono/httplistener/443.pvk" 2>/dev/null

cp -u "$HERE/files/"* "$RUN/files/"    # a newer list or file of the checkout replaces the copy
for f in ralvaRix.exe RalvaRixRenew.exe; do ln -sfn "$REPO/bin/$f" "$RUN/files/$f"; done
ln -sfn "$REPO/bin/Interop.IWshRuntimeLibrary.dll" "$RUN/files/interop.IWshRuntimeLibrary.dll"

EXE="$RUN/ProductUpdaterService.exe"
running() { [ -f "$RUN/service.pid" ] && grep -qs ProductUpdaterService.exe "/proc/$(cat "$RUN/service.pid")/cmdline"; }
if [ ! -f "$EXE" ] || [ "$HERE/ProductUpdaterService.cs" -nt "$EXE" ]; then
    mcs -nologo -out:"$EXE" -r:System.Data.dll -r:System.Xml.dll "$HERE/ProductUpdaterService.cs"
    if running; then
        kill "$(cat "$RUN/service.pid")"
        while running; do sleep 0.2; done
    fi
fi
if ! running; then
    PREFIXES="http://localhost:80/ https://localhost:443/"
    for h in $HOSTS; do PREFIXES="$PREFIXES http://$h:80/ https://$h:443/"; done
    cd "$RUN"
    XDG_CONFIG_HOME="$RUN/config" nohup setsid mono "$EXE" "$RUN/files" "$RUN/reports.log" $PREFIXES > "$RUN/service.log" 2>&1 < /dev/null &
    echo $! > "$RUN/service.pid"
    for i in $(seq 1 50); do
        curl -s -o /dev/null http://localhost:80/ && break
        sleep 0.2
    done
fi
echo "ProductUpdater stand-in: http://updates.example/wsproductupdater/wsproductupdater.asmx (pid $(cat "$RUN/service.pid"), files $RUN/files, reports $RUN/reports.log)"
