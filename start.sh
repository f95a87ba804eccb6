#!/usr/bin/env bash
# Starts the built site (site/, from `dotnet build App/App.vbproj`) on 127.0.0.1:PORT:
# Mono's ASP.NET (fastcgi-mono-server4) behind nginx. Creates the database from
# capadatos/schema.sql when it is missing. Runs until stopped (Ctrl+C).
set -eu
cd "$(dirname "$0")"
root=$PWD
port=${1:-8080}
fcgi=$((port + 1000))
run=$root/run/$port
mkdir -p "$run/tmp" "$root/site/App_Data/correo"
[ -f site/App_Data/samm.db ] || sqlite3 site/App_Data/samm.db < capadatos/schema.sql
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $run/tmp;
  fastcgi_temp_path $run/tmp;
  server {
    listen 127.0.0.1:$port;
    root $root/site;
    index default.aspx;
    absolute_redirect off;
    charset utf-8;
    location / { try_files \$uri \$uri/ =404; }
    location ~ \.(aspx|axd|ashx)\$ {
      fastcgi_pass 127.0.0.1:$fcgi;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
export MONO_IOMAP=all
TMPDIR=$run/tmp fastcgi-mono-server4 /applications=/:"$root/site" /socket=tcp:127.0.0.1:$fcgi > "$run/mono.log" 2>&1 &
trap 'kill $! 2>/dev/null' EXIT INT TERM
echo "Site: http://127.0.0.1:$port/"
nginx -c "$run/nginx.conf" -p "$run"
