#!/usr/bin/env bash
# Starts the stand-in update and statistics server (UpdateServer.vb) on port 80 (as root), serving the sample
# update: version.txt and a Majx86.zip made here from sample/package. The host names the programs use point at
# this machine through /etc/hosts, those of the web geocoding and routing services and map tiles (ServicesWeb.vb) too.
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
[ -f bin/Debug/net48/UpdateServer.exe ] || dotnet build UpdateServer.vbproj >/dev/null
exec mono bin/Debug/net48/UpdateServer.exe "$SITE" 80
