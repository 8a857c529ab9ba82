#!/bin/bash
# Starts the stand-ins' one real database server, MariaDB (Debian's mariadb-server), if it isn't
# running, loads the stand-ins' seed SQL (stubs/*.sql) into it afresh, and starts the SQL Server stand-in.
set -euo pipefail
cd "$(dirname "$0")"
if ! mysqladmin ping --silent 2>/dev/null; then
    service mariadb start
fi
for seed in *.sql; do
    mysql < "$seed"
done
# The SQL Server stand-in (built by `dotnet build Backend.slnx`), if nothing listens on its port yet.
port=${SQLSERVER_STANDIN_PORT:-1433}
if ! (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; then
    nohup mono SqlServer/bin/Debug/net48/SqlServerStandIn.exe > /tmp/sqlserver-standin.log 2>&1 &
    for _ in $(seq 50); do
        (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break
        sleep 0.2
    done
fi
