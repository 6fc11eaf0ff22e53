#!/bin/bash
# Builds the site, starts MariaDB (its data in .run/db) with the schema loaded, and serves src/ through
# fastcgi-mono-server4 behind nginx on 127.0.0.1:8080. Stops what an earlier start left running first.
set -e
cd "$(dirname "$0")"
run=$PWD/.run
pkill -f "$run|applications=/:$PWD/src" && while pgrep -f "$run|applications=/:$PWD/src" >/dev/null; do sleep 1; done
mkdir -p $run
dotnet build src/App.vbproj
[ -d $run/db ] || mariadb-install-db --user=root --datadir=$run/db --auth-root-authentication-method=normal >$run/db.log
mariadbd --user=root --datadir=$run/db --socket=$run/db.sock --bind-address=127.0.0.1 --old-mode=NO_NULL_COLLATION_IDS >>$run/db.log 2>&1 &
until mariadb -S $run/db.sock -u root < src/schema.sql 2>/dev/null; do sleep 1; done
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:$PWD/src /socket=tcp:127.0.0.1:9000 >$run/site.log 2>&1 &
cat > $run/nginx.conf <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:8080;
    root $PWD/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:9000;
    }
  }
}
CONF
nginx -p $run -c $run/nginx.conf
until curl -sf -o /dev/null http://127.0.0.1:8080/Inventory/Report/CRReportReceivePurchase_Sysaria.aspx; do sleep 1; done
echo "http://127.0.0.1:8080/Inventory/Report/CRReportReceivePurchase_Sysaria.aspx?LangID=1&StaffID=1&StaffRoleID=1&InvenID=1&DocumentShopID=SH&DocumentID=D"
