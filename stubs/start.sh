#!/usr/bin/env bash
# Starts the stand-in servers (bin/stubs/Stubs.exe) in the background on 127.0.0.1:${STUB_PORT:-3128}
# after making their certificates once (in one folder of the user's, so that every checkout
# agrees with the user's certificate store) and giving the TLS one to Mono's trust store.
# The callers then export http_proxy and https_proxy=http://127.0.0.1:$STUB_PORT. The process id is
# kept beside the log (stubs-$PORT.pid): the next start on the port ends that process alone.
# Box logins: login:password:box id:user name, the first the default one of the README. The update
# offered is the program's own build (bin/) unless the caller gives --update download=<folder>.
cd "$(dirname "$0")"
PORT=${STUB_PORT:-3128}
DIR="${XDG_DATA_HOME:-$HOME/.local/share}/vrep-stubs"
mkdir -p $DIR
pfx() { # name subject [extensions]
    [ -f $DIR/$1.pfx ] && return
    openssl req -x509 -newkey rsa:2048 -nodes -days 730 -subj "/CN=$2" ${3:+-addext "$3"} \
        -keyout $DIR/$1.key -out $DIR/$1.pem 2>/dev/null
    openssl pkcs12 -export -in $DIR/$1.pem -inkey $DIR/$1.key -out $DIR/$1.pfx -passout pass:stub \
        -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
}
HOSTS="www.vendor.example ws1.mojedatovaschranka.cz ws1.czebox.cz vrep1.cssz.cz vrep2.cssz.cz vrep1-t.cssz.cz vrep2-t.cssz.cz
    portal.vzp.cz portal.vozp.cz portalz.cpzp.cz portal.ozp.cz portal.zpskoda.cz eforms.zpmvcr.cz portal.rbp-zp.cz
    portal.zpma.cz mportal.mediazp.cz"
[ "$(cat $DIR/proxy.hosts 2>/dev/null)" = "$HOSTS" ] || rm -f $DIR/proxy.pfx
echo "$HOSTS" > $DIR/proxy.hosts
pfx proxy "stand-ins" "subjectAltName=$(printf 'DNS:%s,' $HOSTS | sed 's/,$//')"
pfx sifra "SIFRA stand-in"
pfx isds "ISDS stand-in"
pfx portal "Portal stand-in"
# The user's signing certificate, valid since two days ago (the tray menu offers those valid today),
# issued by a CA of its own and put with its private key into Mono's user store My; user.pfx is the
# same for choosing a certificate file in frmSend.
if [ ! -f $DIR/user.pfx ]; then
    makecert -r -n "CN=Stand-in CA" -sv $DIR/ca.pvk -b 01/01/2025 -e 01/01/2035 -cy authority $DIR/ca.cer >/dev/null
    makecert -n "CN=Jan Novák, O=Firma s.r.o." -ic $DIR/ca.cer -iv $DIR/ca.pvk -sv $DIR/user.pvk -cy end \
        -b "$(date -d '2 days ago' +%m/%d/%Y)" -e "$(date -d '+2 years' +%m/%d/%Y)" -p12 $DIR/user.pfx stub $DIR/user.cer >/dev/null
    openssl pkcs12 -in $DIR/user.pfx -passin pass:stub -nokeys -clcerts | openssl x509 -outform der -out $DIR/user.cer
    # Mono's certmgr takes an argument starting with "/" for an option: the files go by relative name.
    (cd "$DIR" && certmgr -add -c My user.cer >/dev/null && certmgr -importKey -c -p stub My user.pfx >/dev/null)
fi
cert-sync --quiet --user $DIR/proxy.pem >/dev/null
pkill -F $DIR/stubs-$PORT.pid -f Stubs.exe 2>/dev/null
mono ../bin/stubs/Stubs.exe $PORT "$DIR" --box firma01:Heslo123a:f1rm4ab:"Jan Novák" --box firma02:Heslo456b:f2rm5cd:"Eva Malá" \
    --zpmv 12345678:Heslo789c:23457001:12345678 --update download="$(cd .. && pwd)/bin" "$@" > $DIR/stubs-$PORT.log 2>&1 &
echo $! > $DIR/stubs-$PORT.pid
for i in $(seq 50); do grep -q listening $DIR/stubs-$PORT.log 2>/dev/null && exit 0; sleep 0.2; done
cat $DIR/stubs-$PORT.log; exit 1
