#!/bin/bash
# Starts the site: the SQL Server stand-in, fastcgi-mono-server4 and nginx. ./run.sh [port]
cd "$(dirname "$0")" && root=$PWD
port=${1:-8080}
scratch=${TRAVEL_SCRATCH:-$root/.run}; db=${TRAVEL_DB:-$root/data/travel.db}
sqldll=stubs/SqlServer/bin/Release/net10.0/SqlServer.dll
mkdir -p "$scratch" "$(dirname "$db")" && scratch=$(cd "$scratch" && pwd)
[ -f src/bin/App.dll ] || dotnet build src/App.vbproj || exit 1
[ -f $sqldll ] || dotnet build stubs/SqlServer/SqlServer.vbproj -c Release || exit 1
sqlport=$(grep -o 'Data Source=[^;"]*' src/web.config | grep -o ',[0-9]*' | tr -d ,); sqlport=${sqlport:-14330}
freeport() { local p; while p=$((20000 + RANDOM % 30000)); (exec 3<>/dev/tcp/127.0.0.1/$p) 2>/dev/null; do :; done; echo $p; }
export VBNC_PIPE=vbnc$$
stop() {
  trap - INT TERM EXIT; kill $pids 2>/dev/null
  sdk=$(dotnet --list-sdks | tail -n1 | sed -E 's/^([^ ]+) \[(.*)\]$/\2\/\1/')
  dotnet "$sdk/Roslyn/bincore/VBCSCompiler.dll" -shutdown -pipename:$VBNC_PIPE >/dev/null 2>&1
  wait; exit $1
}
trap 'stop 0' INT TERM; trap 'stop $?' EXIT
dotnet $sqldll --port $sqlport --db "$db" --init src/App_Data/schema.sql --init src/App_Data/sample.sql >"$scratch/sql.log" 2>&1 &
pids=$!
until grep -q "^ready" "$scratch/sql.log" 2>/dev/null; do kill -0 $pids 2>/dev/null || { cat "$scratch/sql.log"; exit 1; }; sleep 0.2; done
fport=$(freeport)
PATH=$root/stubs:$PATH MONO_IOMAP=all fastcgi-mono-server4 --applications=/:$root/src --socket=tcp:127.0.0.1:$fport >"$scratch/mono.log" 2>&1 &
pids="$pids $!"
cat >"$scratch/nginx.conf" <<CONF
daemon off; pid $scratch/nginx.pid; error_log $scratch/nginx-error.log; worker_processes 1;$( [ $(id -u) = 0 ] && echo " user root;")
events { worker_connections 256; }
http {
  access_log off; include /etc/nginx/mime.types;
  client_body_temp_path $scratch/tmp-body; fastcgi_temp_path $scratch/tmp-fcgi; proxy_temp_path $scratch/tmp-proxy;
  uwsgi_temp_path $scratch/tmp-uwsgi; scgi_temp_path $scratch/tmp-scgi;
  server {
    listen 127.0.0.1:$port; root $root/src;
    location ~* \.(js|css|gif|png|jpg|ico|txt|htm|html)\$ { }
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$fport;
    }
  }
}
CONF
nginx -p "$scratch" -c "$scratch/nginx.conf" -e "$scratch/nginx-error.log" &
pids="$pids $!"
echo "http://127.0.0.1:$port/admin/Agentslist.aspx"
wait -n; stop 1
