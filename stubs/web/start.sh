#!/bin/sh
# Starts the web stand-ins: Debian's nginx serves stubs/web/<host>/ over HTTPS on 127.0.0.1 under the names the
# program uses (lines in /etc/hosts), with a self-signed certificate; /etc/chromium.d/duobooster gives Chromium the
# flags it needs here. A run can bring its own exercises: DUOBOOSTER_CVICENI=<file> is served as /cviceni.json.
set -e
here=$(cd "$(dirname "$0")" && pwd)
run=/tmp/duobooster-web
hosts="www.duolingo.com duome.eu translate.google.cz www.speechtexter.com www.pandorabots.com"
mkdir -p "$run"
[ -f "$run/cert.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 365 -subj "/CN=duobooster-stand-in" \
    -keyout "$run/key.pem" -out "$run/cert.pem" 2>/dev/null
cp "${DUOBOOSTER_CVICENI:-$here/www.duolingo.com/cviceni.json}" "$run/cviceni.json"
for h in $hosts; do grep -q " $h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts; done
mkdir -p /etc/chromium.d
echo 'export CHROMIUM_FLAGS="$CHROMIUM_FLAGS --no-sandbox --ignore-certificate-errors --disable-background-networking --disable-component-update --disable-sync --no-first-run"' > /etc/chromium.d/duobooster
sed -e "s#@WEB@#$here#g" -e "s#@RUN@#$run#g" "$here/nginx.conf" > "$run/nginx.conf"
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null && sleep 0.5 || true
nginx -c "$run/nginx.conf"
