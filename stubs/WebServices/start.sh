#!/bin/sh
# Starts the web-service stand-in: a certificate for localhost and downloads.example trusted by Mono, the hosts line for downloads.example, then the server on 127.0.0.1:443 (data in $1, default /var/lib/solrolia-webservices).
set -e
DATA=${1:-/var/lib/solrolia-webservices}
mkdir -p "$DATA/Updates"
if [ ! -f "$DATA/c.pfx" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -keyout "$DATA/k.pem" -out "$DATA/c.pem" -days 3650 -subj /CN=localhost -addext "subjectAltName=DNS:localhost,DNS:downloads.example" 2>/dev/null
  openssl pkcs12 -export -in "$DATA/c.pem" -inkey "$DATA/k.pem" -out "$DATA/c.pfx" -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  cp "$DATA/c.pem" /usr/local/share/ca-certificates/solrolia-webservices.crt
  update-ca-certificates >/dev/null && cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
grep -q "^127\.0\.0\.1 downloads\.example$" /etc/hosts || echo "127.0.0.1 downloads.example" >> /etc/hosts
cd "$(dirname "$0")" && dotnet build -v q WebServices.vbproj >/dev/null
exec mono bin/Debug/net48/WebServices.exe "$DATA/c.pfx" "$DATA"
