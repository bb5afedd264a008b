# Sourced by run.sh: a throwaway Kerberos realm LOGTOOL.TEST on loopback, made with Debian's krb5
# packages in $run/krb: a principal for the user who runs the program, whose ticket kinit puts in a
# cache of its own, and MSSQLSvc/localhost with a keytab for the SQL Server stand-in.
k=$run/krb
mkdir -p "$k"
cat > "$k/krb5.conf" <<END
[libdefaults]
 default_realm = LOGTOOL.TEST
 dns_lookup_kdc = false
 rdns = false
 dns_canonicalize_hostname = false
[realms]
 LOGTOOL.TEST = {
  kdc = localhost:18888
 }
[domain_realm]
 localhost = LOGTOOL.TEST
END
cat > "$k/kdc.conf" <<END
[kdcdefaults]
 kdc_listen = 18888
 kdc_tcp_listen = 18888
[realms]
 LOGTOOL.TEST = {
  database_name = $k/principal
  key_stash_file = $k/stash
 }
END
PATH=$PATH:/usr/sbin
export KRB5_CONFIG=$k/krb5.conf KRB5_KDC_PROFILE=$k/kdc.conf KRB5CCNAME=FILE:$k/ccache KRB5_KTNAME=FILE:$k/sql.keytab
kdb5_util create -s -r LOGTOOL.TEST -P "$(head -c 16 /dev/urandom | base64)" >/dev/null 2>&1
kadmin.local -q "addprinc -pw throwaway $(id -un)" >/dev/null 2>&1
kadmin.local -q "addprinc -randkey MSSQLSvc/localhost" >/dev/null 2>&1
kadmin.local -q "ktadd -k $k/sql.keytab MSSQLSvc/localhost" >/dev/null 2>&1
krb5kdc -n >"$k/kdc.log" 2>&1 &
for i in $(seq 50); do echo throwaway | kinit "$(id -un)" >/dev/null 2>&1 && break; sleep 0.2; done
