#!/usr/bin/env bash
# Installs what is missing, starts MariaDB with the schema, builds, and serves src/ on http://localhost:8080/
set -e
cd "$(dirname "$0")"
missing=""
for package in mono-devel mono-fastcgi-server4 nginx-light mariadb-server; do
    dpkg -s $package >/dev/null 2>&1 || missing="$missing $package"
done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi
service mariadb start
mysql -e "CREATE DATABASE IF NOT EXISTS inventory CHARACTER SET utf8mb4;
  CREATE USER IF NOT EXISTS 'inventory'@'localhost' IDENTIFIED BY 'inventory';
  GRANT ALL ON inventory.* TO 'inventory'@'localhost';"
mysql inventory < src/App_Data/schema.sql
dotnet build src/App.vbproj
pkill -f fastcgi-mono-server4 || true
nginx -p "$PWD/" -c nginx.conf -s stop 2>/dev/null || true
rm -f /tmp/inventory-fastcgi.sock
setsid fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=unix:/tmp/inventory-fastcgi.sock >/tmp/inventory-fastcgi.log 2>&1 &
for i in $(seq 30); do [ -S /tmp/inventory-fastcgi.sock ] && break; sleep 1; done
chmod 666 /tmp/inventory-fastcgi.sock
nginx -p "$PWD/" -c nginx.conf
echo "Serving http://localhost:8080/Inventory/Report/CRReportReceiveFromTransfer.aspx"
