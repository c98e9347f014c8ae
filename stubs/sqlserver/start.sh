#!/usr/bin/env bash
# Starts the SQL Server stand-in on 127.0.0.1:1433 (run as root, after `dotnet build Parts.slnx`).
# Trusted_Connection is Windows sign-in: Mono's SqlClient asks GSSAPI for a Kerberos ticket for
# MSSQLSvc/localhost first. This sets up a local realm for it (Debian's krb5-kdc and
# krb5-admin-server, writing /etc/krb5.conf), starts its KDC and signs this machine's user in
# with kinit. The databases are kept in the folder given, or in stubs/sqlserver/data; delete it to
# start afresh.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data=${1:-$here/data}
realm=SQLSTANDIN.LOCAL
user=sqluser
password=standin

if ! grep -q "$realm" /etc/krb5.conf 2>/dev/null; then
    cat > /etc/krb5.conf <<CONF
[libdefaults]
    default_realm = $realm
    rdns = false
    dns_canonicalize_hostname = false
    dns_lookup_kdc = false
    dns_lookup_realm = false
[realms]
    $realm = {
        kdc = 127.0.0.1
        admin_server = 127.0.0.1
    }
[domain_realm]
    localhost = $realm
[logging]
    kdc = FILE:/var/log/krb5kdc.log
CONF
fi
if [ ! -f /var/lib/krb5kdc/principal ]; then
    mkdir -p /var/lib/krb5kdc /etc/krb5kdc
    kdb5_util create -s -r "$realm" -P "$password" >/dev/null
    kadmin.local -q "addprinc -randkey MSSQLSvc/localhost" >/dev/null
    kadmin.local -q "addprinc -pw $password $user" >/dev/null
fi
pgrep -x krb5kdc >/dev/null || krb5kdc
echo "$password" | kinit "$user" >/dev/null

if ! (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; then
    nohup mono "$here/bin/Debug/net48/SqlServer.exe" "$here" "$data" > "$here/server.log" 2>&1 &
    echo $! > "$here/server.pid"
    for _ in $(seq 50); do
        (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null && break
        sleep 0.2
    done
fi
echo "SQL Server stand-in on 127.0.0.1:1433 (log: stubs/sqlserver/server.log)"
