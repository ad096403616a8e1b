#!/usr/bin/env bash
# Starts the stand-in for the vendor's cloud API (see Server.vb) on 127.0.0.1.
# Usage: bash stubs/ApiServer/start.sh [PORT] [DATA_FOLDER]   (defaults: 8443, stubs/ApiServer/data)
# Builds it if needed, makes its HTTPS certificate for localhost once (kept in
# ~/.config/apiserver-cert, outside the repository), has Mono trust it, then prints the
# address; the program's ApiServer setting takes it without https:// (localhost:PORT).
set -e
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
PORT="${1:-8443}"
DATA="${2:-$HERE/data}"
EXE="$HERE/bin/Release/net48/ApiServer.exe"

if [ ! -f "$EXE" ]; then
  dotnet build "$HERE/ApiServer.vbproj" -c Release >&2
fi

CONF="${XDG_CONFIG_HOME:-$HOME/.config}"
CERT="$CONF/apiserver-cert"
# Mono reads a private key only when each of its numbers fills its full length (a 2048-bit key
# whose private exponent happens to be 255 bytes long is refused), so such keys are made again.
full_length() {
  openssl rsa -in "$1" -text -noout 2>/dev/null | awk '
    /^[a-zA-Z]/ { name = $1; next }
    { gsub(/[ :]/, ""); v[name] = v[name] $0 }
    END { for (n in v) { s = v[n]; sub(/^00/, "", s); len[n] = length(s) / 2 }
          ok = len["privateExponent:"] == 256
          split("prime1: prime2: exponent1: exponent2: coefficient:", h, " ")
          for (i in h) ok = ok && len[h[i]] == 128
          exit !ok }'
}
if [ ! -f "$CERT/cert.pvk" ] || ! full_length "$CERT/key.pem"; then
  mkdir -p "$CERT"
  for try in 1 2 3 4 5 6 7 8 9 10; do
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/O=WelroDex API stand-in/CN=localhost" \
      -addext "subjectAltName=DNS:localhost,IP:127.0.0.1" \
      -keyout "$CERT/key.pem" -out "$CERT/cert.pem" 2>/dev/null
    full_length "$CERT/key.pem" && break
  done
  openssl rsa -in "$CERT/key.pem" -outform PVK -pvk-none -out "$CERT/cert.pvk" 2>/dev/null
  openssl x509 -in "$CERT/cert.pem" -outform DER -out "$CERT/cert.cer"
fi
# Mono (BTLS) trusts the certificate for this user: it is added to the user's store under its
# subject hash, beside what is there. Mono's HttpListener takes it per port from httplistener/.
TRUST="$CONF/.mono/new-certs/Trust"
mkdir -p "$TRUST"
cp "$CERT/cert.pem" "$TRUST/$(openssl x509 -hash -noout -in "$CERT/cert.pem").0"
LISTENER="$CONF/.mono/httplistener"
mkdir -p "$LISTENER"
cp "$CERT/cert.cer" "$LISTENER/$PORT.cer"
cp "$CERT/cert.pvk" "$LISTENER/$PORT.pvk"

exec env MONO_IOMAP=all mono "$EXE" --port "$PORT" --data "$DATA" --config "$HERE/ApiData.json"
