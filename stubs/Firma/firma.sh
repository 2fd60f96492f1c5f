#!/bin/sh
# Stand-in for the signing programs of the signing devices (Dike, ArubaSign, FirmaCerta, FileProtector),
# which FatturaPA starts with the file to sign ("Firma file xml"). It signs the file as those programs
# do, CAdES-BES in a .p7m (CMS SignedData, DER, content attached) written beside it, with a throwaway
# self-signed key in place of the device's certificate.
# Use: stubs/Firma/firma.sh <file.xml>   (set its path in FatturaPA's "Opzioni di firma")
set -e
f="$1"
d=$(mktemp -d)
trap 'rm -rf "$d"' EXIT
openssl req -x509 -newkey rsa:2048 -nodes -keyout "$d/k.pem" -out "$d/c.pem" -days 2 -subj "/CN=Firma di prova" >/dev/null 2>&1
openssl cms -sign -binary -nodetach -md sha256 -in "$f" -signer "$d/c.pem" -inkey "$d/k.pem" -outform DER -out "$f.p7m"
