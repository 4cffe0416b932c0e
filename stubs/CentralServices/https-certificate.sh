#!/usr/bin/env bash
# Gives the Central Services stand-in a certificate for https on PORT (Mono's HttpListener takes it
# from ~/.config/.mono/httplistener/PORT.cer and PORT.pvk) and makes this user's Mono trust it,
# so that the client's certificate check ("no certificate problem") passes for host localhost.
set -eu
port=${1:?usage: https-certificate.sh PORT}
dir="$HOME/.config/.mono/httplistener"
mkdir -p "$dir"
work=$(mktemp -d)
openssl req -x509 -newkey rsa:2048 -sha256 -nodes -days 3650 -subj "/CN=localhost" \
  -addext "subjectAltName=DNS:localhost" -keyout "$work/key.pem" -out "$work/cert.pem" 2>/dev/null
openssl x509 -in "$work/cert.pem" -outform DER -out "$dir/$port.cer"
openssl rsa -in "$work/key.pem" -outform PVK -pvk-none -out "$dir/$port.pvk" 2>/dev/null
cert-sync --user "$work/cert.pem" >/dev/null
rm -rf "$work"
