#!/usr/bin/env bash
# Builds the example site and serves it on 127.0.0.1, port from the first argument or $PORT (8080
# when unset), with fastcgi-mono-server4 (on the next port) behind nginx. Both run in the
# foreground; Ctrl-C stops both.
set -euo pipefail
site=$(cd "$(dirname "$0")" && pwd)
port=${1:-${PORT:-8080}}
fastcgi=$((port + 1))
dotnet build "$site/Example.vbproj"

tmp=$(mktemp -d)
mkdir "$tmp/logs"
cat > "$tmp/nginx.conf" <<CONF
user $(id -un);
pid $tmp/nginx.pid;
error_log stderr;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $tmp/body;
  fastcgi_temp_path $tmp/fastcgi;
  server {
    listen 127.0.0.1:$port;
    root $site;
    index Default.aspx;
    location ~ \.aspx\$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$fastcgi;
    }
  }
}
CONF

fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$fastcgi &
server=$!
trap 'kill $server 2>/dev/null; rm -rf "$tmp"' EXIT
echo "Serving http://127.0.0.1:$port/ (Ctrl-C stops)"
nginx -p "$tmp" -c "$tmp/nginx.conf" -g 'daemon off;'
