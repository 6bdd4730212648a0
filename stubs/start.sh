#!/usr/bin/env bash
# Starts the stand-in servers (bin/stubs/Stubs.exe) in the background on 127.0.0.1:${STUB_PORT:-3128}
# after making their certificates once (stubs/run/) and giving the TLS one to Mono's trust store.
# The callers then export http_proxy and https_proxy=http://127.0.0.1:$STUB_PORT.
# Box logins: login:password:box id:user name, the first the default one of the README.
cd "$(dirname "$0")"
PORT=${STUB_PORT:-3128}
DIR=run
mkdir -p $DIR
pfx() { # name subject [extensions]
    [ -f $DIR/$1.pfx ] && return
    openssl req -x509 -newkey rsa:2048 -nodes -days 730 -subj "/CN=$2" ${3:+-addext "$3"} \
        -keyout $DIR/$1.key -out $DIR/$1.pem 2>/dev/null
    openssl pkcs12 -export -in $DIR/$1.pem -inkey $DIR/$1.key -out $DIR/$1.pfx -passout pass:stub \
        -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
}
HOSTS="www.vendor.example ws1.mojedatovaschranka.cz ws1.czebox.cz"
pfx proxy "stand-ins" "subjectAltName=$(printf 'DNS:%s,' $HOSTS | sed 's/,$//')"
pfx sifra "SIFRA stand-in"
pfx isds "ISDS stand-in"
cert-sync --quiet --user $DIR/proxy.pem >/dev/null
pkill -f "Stubs.exe $PORT " 2>/dev/null
mono ../bin/stubs/Stubs.exe $PORT "$PWD/$DIR" --box firma01:Heslo123a:f1rm4ab:"Jan Novák" --box firma02:Heslo456b:f2rm5cd:"Eva Malá" "$@" > $DIR/stubs-$PORT.log 2>&1 &
for i in $(seq 50); do grep -q listening $DIR/stubs-$PORT.log 2>/dev/null && exit 0; sleep 0.2; done
cat $DIR/stubs-$PORT.log; exit 1
