#!/bin/sh
# Makes a self-signed certificate for https://localhost:PORT (default 8443) for the stand-in importer
# service: Mono's HttpListener serves it from PORT.cer and PORT.pvk, and cert-sync makes Mono's client trust it.
set -e
port=${1:-8443}
dir=$HOME/.config/.mono/httplistener
[ -f "$dir/$port.pvk" ] && exit 0
mkdir -p "$dir"
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost -addext subjectAltName=DNS:localhost \
    -keyout "$dir/localhost.key" -out "$dir/localhost.pem" 2>/dev/null
openssl x509 -in "$dir/localhost.pem" -outform DER -out "$dir/$port.cer"
openssl rsa -in "$dir/localhost.key" -outform PVK -pvk-none -out "$dir/$port.pvk" 2>/dev/null
cert-sync --user "$dir/localhost.pem" >/dev/null
