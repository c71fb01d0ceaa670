#!/bin/bash
# Starts every stand-in in the background (as root: ports 80, 443, 161/udp) and waits until each
# answers: the SQL Server stand-in (127.0.0.1:1433), the activation portal stand-in (127.0.0.1:80,
# reached as portal-activacion.example through /etc/hosts) and the printer stand-in host
# (127.0.0.11-52). Logs go to ${STUB_LOGS:-/tmp/visor-stubs}. A stand-in already running is kept.
cd "$(dirname "$0")"
logs=${STUB_LOGS:-/tmp/visor-stubs}
mkdir -p "$logs"
up() { (exec 3<>"/dev/tcp/$1/$2") 2>/dev/null; }
up 127.0.0.1 1433 || nohup python3 SqlServer/server.py >"$logs/sqlserver.log" 2>&1 &
up 127.0.0.1 80 || nohup python3 portal/server.py >"$logs/portal.log" 2>&1 &
if ! grep -qs ready "$logs/printers.log" || ! up 127.0.0.11 7627; then
    nohup python3 printers/host.py >"$logs/printers.log" 2>&1 &
fi
for i in $(seq 60); do
    up 127.0.0.1 1433 && up 127.0.0.1 80 && grep -qs ready "$logs/printers.log" && exit 0
    sleep 1
done
echo "stand-ins did not start; see $logs" >&2
exit 1
