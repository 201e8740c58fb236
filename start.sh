#!/usr/bin/env bash
# Builds what is missing and starts the site on 127.0.0.1: the database stand-in (stubs/),
# fastcgi-mono-server4 and nginx. Ctrl-C (or SIGTERM) stops all that it started.
# Usage: ./start.sh [HTTP_PORT]; settings: DB_PORT, FCGI_PORT, DATA_DIR (data file and web root)
set -e
cd "$(dirname "$0")"
HTTP_PORT=${1:-${HTTP_PORT:-8080}}
DB_PORT=${DB_PORT:-14330}
FCGI_PORT=${FCGI_PORT:-9000}
DATA_DIR=$(mkdir -p "${DATA_DIR:-build/data}" && cd "${DATA_DIR:-build/data}" && pwd)
www=$DATA_DIR/www

dotnet build -c Release -v q -nologo src/App.vbproj >&2
dotnet build -c Release -v q -nologo stubs/TdsServer.vbproj >&2
[ -d node_modules/ckeditor4 ] || npm install --no-audit --no-fund >&2

# Web root: settings with this run's ports, App.dll, one .compiled file per page and master page
rm -rf "$www"; mkdir -p "$www/bin" "$DATA_DIR/nginx"
cp -r src/wwwroot/. "$www/"
cp -r node_modules/ckeditor4 "$www/Admin/ckeditor"
sed -i "s/127\.0\.0\.1,[0-9]*/127.0.0.1,$DB_PORT/" "$www/web.config"
cp src/bin/Release/net48/App.dll "$www/bin/"
for p in CityDictionarydelete.aspx:CityDictionarydelete CompanyBranchContactDictionarydelete.aspx:CompanyBranchContactDictionarydelete \
    Company_AboutDictionaryadd.aspx:Company_AboutDictionaryadd Userslist.aspx:Userslist login.aspx:login_aspx masterpage.master:masterpage_master; do
  echo "<preserve resultType=\"3\" virtualPath=\"/Admin/${p%%:*}\" hash=\"0\" filehash=\"0\" flags=\"110000\" assembly=\"App\" type=\"ASP.${p#*:}\"></preserve>" > "$www/bin/${p%%:*}.compiled"
done

cat > "$DATA_DIR/nginx/nginx.conf" <<CONF
daemon off;
pid $DATA_DIR/nginx/nginx.pid;
error_log $DATA_DIR/nginx/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $DATA_DIR/nginx;
  fastcgi_temp_path $DATA_DIR/nginx;
  proxy_temp_path $DATA_DIR/nginx;
  server {
    listen 127.0.0.1:$HTTP_PORT;
    root $www;
    location ~ \.(aspx|axd|ashx)$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
CONF

trap 'kill $(jobs -p) 2>/dev/null; wait' EXIT
trap 'exit 0' INT TERM
dotnet stubs/bin/Release/net10.0/TdsServer.dll "$DB_PORT" "$DATA_DIR/travel.db" src/App_Data/schema.sql &
fastcgi-mono-server4 /applications=/:"$www" /socket=tcp:127.0.0.1:"$FCGI_PORT" > "$DATA_DIR/fastcgi.log" 2>&1 &
nginx -c "$DATA_DIR/nginx/nginx.conf" &
for port in "$DB_PORT" "$FCGI_PORT" "$HTTP_PORT"; do
  until (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 0.2; done
done
echo "Sign in at http://127.0.0.1:$HTTP_PORT/Admin/login.aspx"
wait
