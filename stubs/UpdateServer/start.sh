#!/usr/bin/env bash
# Starts the stand-in update and statistics server (UpdateServer.vb) on ports 80 and 443 (HTTPS, as root), serving
# the sample update: version.txt and a Majx86.zip made here from sample/package. The host names the programs use point
# at this machine through /etc/hosts, those of the web geocoding and routing services and map tiles (ServicesWeb.vb)
# too. For HTTPS it makes once (certificat.sh) a self-signed certificate for the update host names and its key, which
# Mono's HttpListener reads for port 443, and has this machine trust that certificate (Mono's store too, through
# update-ca-certificates).
# Usage: bash stubs/UpdateServer/start.sh [site folder]
set -e
cd "$(dirname "$0")"
SITE=$(realpath -m "${1:-/tmp/cynorel-update}")
mkdir -p "$SITE"
cp sample/version.txt "$SITE/"
rm -f "$SITE/Majx86.zip"
(cd sample/package && python3 -m zipfile -c "$SITE/Majx86.zip" *)
HOSTS="www.updates.example updates.example www.stats.example www.stats-carto.example www.update-server.example www.updates-service.example"
grep -q " updates.example" /etc/hosts || echo "127.0.0.1 $HOSTS" >> /etc/hosts
GEO="maps.googleapis.com open.mapquestapi.com geocoder.api.here.com legacy.route.cit.api.here.com isoline.route.api.here.com route.st.nlp.nokia.com"
grep -q " maps.googleapis.com" /etc/hosts || echo "127.0.0.1 $GEO" >> /etc/hosts
TUILES="c.tile.openstreetmap.org otile1.mqcdn.com oatile1.mqcdn.com tiles.virtualearth.net 4.base.maps.api.here.com 4.aerial.maps.api.here.com"
grep -q " c.tile.openstreetmap.org" /etc/hosts || echo "127.0.0.1 $TUILES" >> /etc/hosts
CERTS=${XDG_CONFIG_HOME:-$HOME/.config}/.mono/httplistener
if [ ! -f "$CERTS/443.cer" ]; then
  mkdir -p "$CERTS"
  bash certificat.sh "$CERTS" 443
  openssl x509 -inform DER -in "$CERTS/443.cer" -out /usr/local/share/ca-certificates/updates-example.crt
  update-ca-certificates >/dev/null
fi
[ -f bin/Debug/net48/UpdateServer.exe ] || dotnet build UpdateServer.vbproj >/dev/null
exec mono bin/Debug/net48/UpdateServer.exe "$SITE" 80 443
