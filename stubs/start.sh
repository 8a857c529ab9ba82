#!/bin/bash
# Starts the stand-ins' one real database server, MariaDB (Debian's mariadb-server), if it isn't
# running, and loads the stand-ins' seed SQL (stubs/*.sql) into it afresh.
set -euo pipefail
cd "$(dirname "$0")"
if ! mysqladmin ping --silent 2>/dev/null; then
    service mariadb start
fi
for seed in *.sql; do
    mysql < "$seed"
done
