#!/bin/bash
# Starts the cash bill site on 127.0.0.1:8080: PostgreSQL, fastcgi-mono-server4 and nginx; logs go to log/.
set -e
cd "$(dirname "$0")"
dpkg -s mono-fastcgi-server4 nginx-light postgresql >/dev/null 2>&1 ||
  { apt-get update && apt-get install -y mono-fastcgi-server4 nginx-light postgresql; }
service postgresql start
if ! su postgres -c "psql -lqt" | grep -qw cas; then
  su postgres -c "psql -c \"CREATE ROLE cas LOGIN PASSWORD 'cas'\" && createdb -O cas cas"
  PGPASSWORD=cas psql -q -h localhost -U cas cas -f src/schema.sql
fi
dotnet build src/App.vbproj
mkdir -p log
pkill -f "fastcgi-mono-server4|nginx -c $PWD/log" && sleep 1
cat > log/nginx.conf <<CONF
pid $PWD/log/nginx.pid;
error_log $PWD/log/nginx.log;
events {}
http {
  access_log $PWD/log/access.log;
  server {
    listen 127.0.0.1:8080;
    root $PWD/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
CONF
setsid fastcgi-mono-server4 /applications=/:$PWD/src/ /socket=tcp:127.0.0.1:9000 >log/fastcgi.log 2>&1 </dev/null &
nginx -c $PWD/log/nginx.conf
timeout 60 bash -c 'until (: </dev/tcp/127.0.0.1/9000) 2>/dev/null; do sleep 1; done'
echo "Cash bill: http://127.0.0.1:8080/OP/TestMatrixPrint.aspx?rpcslno=<bill serial no.>&ptno=<visit serial no.>"
