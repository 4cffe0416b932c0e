#!/usr/bin/env bash
# Gives the Central Services stand-in a certificate for https on PORT (Mono's HttpListener takes it
# from ~/.config/.mono/httplistener/PORT.cer and PORT.pvk) and makes this user's Mono trust it,
# so that the client's certificate check ("no certificate problem") passes for host localhost.
# One certificate serves every port: it is made once, as this user's Mono store keeps one
# certificate per name (CN=localhost), and reused.
set -eu
port=${1:?usage: https-certificate.sh PORT}
dir="$HOME/.config/.mono/httplistener"
mkdir -p "$dir"

# Whether every private component of the RSA key in $1 has its full length: Mono pairs the
# certificate without its private key when one is a byte shorter.
full_length() {
  [ -f "$1" ] && openssl rsa -in "$1" -text -noout 2>/dev/null | awk '
    /^[a-zA-Z]/ { name = $1; next }
    { hex[name] = hex[name] $1 }
    END {
      for (n in hex) { h = hex[n]; gsub(":", "", h); sub(/^00/, "", h); size[n] = length(h) / 2 }
      full = size["modulus:"]
      exit !(size["privateExponent:"] == full && size["prime1:"] == full / 2 && size["prime2:"] == full / 2 &&
             size["exponent1:"] == full / 2 && size["exponent2:"] == full / 2 && size["coefficient:"] == full / 2)
    }'
}

if [ ! -f "$dir/localhost.pvk" ]; then
  work=$(mktemp -d)
  until full_length "$work/key.pem"; do
    openssl genrsa -out "$work/key.pem" 2048 2>/dev/null
  done
  openssl req -x509 -new -key "$work/key.pem" -sha256 -days 3650 -subj "/CN=localhost" \
    -addext "subjectAltName=DNS:localhost" -out "$work/cert.pem"
  openssl x509 -in "$work/cert.pem" -outform DER -out "$dir/localhost.cer"
  cert-sync --user "$work/cert.pem" >/dev/null
  openssl rsa -in "$work/key.pem" -outform PVK -pvk-none -out "$dir/localhost.pvk" 2>/dev/null
  rm -rf "$work"
fi
cp "$dir/localhost.cer" "$dir/$port.cer"
cp "$dir/localhost.pvk" "$dir/$port.pvk"
