#!/bin/bash
# Starts what a user needs on 127.0.0.1: the database stand-in (schema and first-run data), the site under
# fastcgi-mono-server4, nginx in front with the sign-in stand-in; prints the URL. `./start.sh stop` ends them.
# Installs what it needs where missing (Debian): mono-complete mono-fastcgi-server4 nginx-light postgresql. Run ./build.sh first.
cd "$(dirname "$0")"
for c in mono fastcgi-mono-server4 nginx curl /usr/lib/postgresql/15/bin/pg_ctl; do command -v $c >/dev/null || missing=1; done
[ -z "$missing" ] || { apt-get update -qq &&
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete mono-fastcgi-server4 nginx-light postgresql curl >/dev/null; }
. "${SETTINGS:-./settings.env}"
RUN=$(realpath -m "$RUN_DIR"); SITE=$(realpath -m "$SITE_DIR")
stop() {
  [ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null
  [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null
  rm -f "$RUN/nginx.pid" "$RUN/fastcgi.pid"
  stubs/database.sh stop
}
if [ "$1" = stop ]; then stop; exit 0; fi
[ -f "$SITE/web.config" ] || { echo "site/ missing: run ./build.sh first" >&2; exit 1; }
mkdir -p "$RUN/logs" "$RUN/nginx"
stubs/database.sh start || exit 1
export MONO_IOMAP=all
setsid fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:$FASTCGI_PORT \
  /logfile="$RUN/logs/fastcgi.log" > "$RUN/logs/fastcgi.out" 2>&1 < /dev/null &
echo $! > "$RUN/fastcgi.pid"
sed -e "s|@RUN@|$RUN|g; s|@SITE@|$SITE|g; s|@SITE_PORT@|$SITE_PORT|; s|@FASTCGI_PORT@|$FASTCGI_PORT|; s|@HTPASSWD@|$PWD/stubs/htpasswd|" \
  stubs/nginx.conf > "$RUN/nginx.conf"
nginx -c "$RUN/nginx.conf" -p "$RUN/nginx" || { stop; exit 1; }
# The first request compiles the site: wait until a page answers.
for i in $(seq 1 120); do
  code=$(curl -s -o /dev/null -w '%{http_code}' -u admin:admin "http://127.0.0.1:$SITE_PORT/web.config")
  [ "$code" != 000 ] && [ "$code" != 502 ] && break
  sleep 1
done
echo "Site: http://127.0.0.1:$SITE_PORT/ (sign in as admin / admin)"
