#!/bin/sh
# Setup, once per machine (as root): installs what the build and the tests need, builds the
# native stand-ins in stubs/, starts MariaDB and makes the test database and user.
set -e
cd "$(dirname "$0")"

if ! command -v mono >/dev/null || ! command -v mysqld >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v socat >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mariadb-server xvfb xauth socat gcc
fi

for name in kernel32 ws2_32; do
    gcc -shared -fPIC -O2 -o stubs/lib$name.so stubs/$name.c
done
gcc -shared -fPIC -O2 -o stubs/libptyioctl.so stubs/ptyioctl.c -ldl

if ! mysqladmin ping >/dev/null 2>&1; then
    mysqld_safe --user=mysql >/dev/null 2>&1 &
    for i in $(seq 60); do
        mysqladmin ping >/dev/null 2>&1 && break
        sleep 1
    done
fi

mysql -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS backend_test;
CREATE DATABASE IF NOT EXISTS backend_other;
CREATE USER IF NOT EXISTS 'backend'@'localhost' IDENTIFIED BY 'backend';
CREATE USER IF NOT EXISTS 'backend'@'127.0.0.1' IDENTIFIED BY 'backend';
GRANT ALL ON backend_test.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
GRANT ALL ON backend_other.* TO 'backend'@'localhost', 'backend'@'127.0.0.1';
SQL
