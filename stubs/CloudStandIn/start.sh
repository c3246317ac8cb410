#!/bin/sh
# Starts the cloud stand-in for a run of the program by hand: certificate trusted by Mono, hosts lines to 127.0.0.2, then the server (data in $1, default /var/lib/cloudstandin).
set -e
DATA=${1:-/var/lib/cloudstandin}
BUCKETS=${BUCKETS:-torlaria-pruebas}
HOSTS="s3.amazonaws.com s3-eu-west-1.amazonaws.com www.googleapis.com accounts.google.com graph.microsoft.com login.microsoftonline.com"
for b in $BUCKETS; do HOSTS="$HOSTS $b.s3.amazonaws.com s3.$b.s3.amazonaws.com"; done
mkdir -p "$DATA"
if [ ! -f "$DATA/c.pfx" ]; then
  SAN=$(for h in $HOSTS; do printf 'DNS:%s,' "$h"; done)
  openssl req -x509 -newkey rsa:2048 -nodes -keyout "$DATA/k.pem" -out "$DATA/c.pem" -days 3650 -subj /CN=CloudStandIn -addext "subjectAltName=${SAN%,}" 2>/dev/null
  openssl pkcs12 -export -in "$DATA/c.pem" -inkey "$DATA/k.pem" -out "$DATA/c.pfx" -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  cp "$DATA/c.pem" /usr/local/share/ca-certificates/cloudstandin.crt
  update-ca-certificates >/dev/null && cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
for h in $HOSTS; do grep -q "^127\.0\.0\.2 $h\$" /etc/hosts || echo "127.0.0.2 $h" >> /etc/hosts; done
cd "$(dirname "$0")" && dotnet build -v q CloudStandIn.vbproj >/dev/null
exec mono bin/Debug/net48/CloudStandIn.exe "$DATA/c.pfx" "$DATA" 127.0.0.2 443 2121
