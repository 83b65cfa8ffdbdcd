#!/usr/bin/env bash
# Makes the self-signed certificate of the update host names for an HTTPS port of the stand-in server, and its key,
# in the form Mono's HttpListener reads for that port: <folder>/<port>.cer and <port>.pvk. Mono's TLS server fails
# every handshake with a key one of whose numbers is shorter than its full length (about one key in ten that openssl
# makes), so such a key is made anew.
# Usage: bash certificat.sh <folder> <port>
set -e
cd "$1"
until openssl rsa -in "$2.key" -traditional -outform DER 2>/dev/null | openssl asn1parse -inform DER 2>/dev/null | awk -F: '/INTEGER/ && length($NF) % 256 == 0 {n++} END {exit n != 7}'; do
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=www.updates.example -addext "subjectAltName=DNS:www.updates.example,DNS:updates.example" -addext "basicConstraints=critical,CA:FALSE" -keyout "$2.key" -out "$2.pem" 2>/dev/null
done
openssl rsa -in "$2.key" -outform PVK -pvk-none -out "$2.pvk" 2>/dev/null
openssl x509 -in "$2.pem" -outform DER -out "$2.cer"
rm "$2.key" "$2.pem"
