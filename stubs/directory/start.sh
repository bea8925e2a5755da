#!/bin/bash
# Starts the Active Directory stand-in: a Samba AD DC (realm AD.TEST, domain AD) provisioned into
# .run/samba and listening on 127.0.0.1:389, the users of users.tsv, and in front of it the LDAP
# proxy (LdapProxy, standing in for ADSI's client side) on 127.0.0.2:389, which ad.test resolves to.
# Run as root. Idempotent: what is already provisioned, created or running is left as it is.
set -e
HERE=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
ROOT=$(cd "$HERE/../.." && pwd)
RUN=$ROOT/.run
S=$RUN/samba
CONF=$S/etc/smb.conf
PW='Pa55word.2026'
mkdir -p "$RUN"

# 1. Provision once.
if [ ! -f "$S/private/sam.ldb" ]; then
  rm -rf "$S"
  samba-tool domain provision --targetdir="$S" --realm=AD.TEST --domain=AD --server-role=dc \
    --dns-backend=NONE --host-name=dc1 --adminpass="$PW" --option="interfaces=lo" \
    --option="bind interfaces only=yes" --option="server services=ldap" >"$RUN/samba-provision.log" 2>&1
  sed -i -e '/^\s*log file = /d' -e "/^\[global\]/a\\
\tldap server require strong auth = no\\
\tpid directory = $S/run\\
\tlog file = $S/log/samba.log" "$CONF"
  mkdir -p "$S/run" "$S/log"
  samba-tool domain passwordsettings set -s "$CONF" --max-pwd-age=0 >/dev/null
fi

# 2. Start samba (it daemonizes) and wait until LDAP answers.
ldap_up() { ldbsearch -H ldap://127.0.0.1 -b "" -s base dn >/dev/null 2>&1; }
if ! { [ -f "$S/run/samba.pid" ] && kill -0 "$(cat "$S/run/samba.pid")" 2>/dev/null; }; then
  samba -s "$CONF" -D
fi
for i in $(seq 120); do ldap_up && break; sleep 0.5; done
ldap_up || { echo "samba LDAP does not answer; see $S/log" >&2; exit 1; }

# 3. Users: create missing ones, then set every non-empty column of users.tsv as an attribute.
SAM=$S/private/sam.ldb
{
  IFS=$'\t' read -r -a cols
  while IFS=$'\t' read -r -a vals || [ ${#vals[@]} -gt 0 ]; do
    [ -n "${vals[0]}" ] || continue
    u=${vals[0]}
    dn=$(ldbsearch -H "$SAM" "(sAMAccountName=$u)" dn 2>/dev/null | sed -n 's/^dn: //p')
    if [ -z "$dn" ]; then
      samba-tool user create "$u" "$PW" -s "$CONF" --given-name="${vals[1]}" --surname="${vals[2]}" >/dev/null
      dn=$(ldbsearch -H "$SAM" "(sAMAccountName=$u)" dn | sed -n 's/^dn: //p')
    fi
    ldif="dn: $dn"$'\nchangetype: modify'
    for ((i = 1; i < ${#cols[@]}; i++)); do
      v=${vals[i]%$'\r'}; a=${cols[i]%$'\r'}
      [ -n "$v" ] && ldif+=$'\n'"replace: $a"$'\n'"$a: $v"$'\n-'
    done
    echo "$ldif" | ldbmodify -H "$SAM" >/dev/null
  done
} < "$HERE/users.tsv"
# Every account gets a sign-in name with the domain, as samba-tool gives the users it creates (the
# built-in ones have none), so whichever account a search finds first carries the domain.
ldbsearch -H "$SAM" '(&(objectClass=user)(!(userPrincipalName=*)))' sAMAccountName | awk '
  /^dn: / { dn = substr($0, 5) }
  /^sAMAccountName: / { printf "dn: %s\nchangetype: modify\nreplace: userPrincipalName\nuserPrincipalName: %s@ad.test\n\n", dn, substr($0, 17) }' |
  ldbmodify -H "$SAM" >/dev/null

# 4. ad.test resolves to the proxy, not to samba.
grep -qE '^127\.0\.0\.2[[:space:]]+ad\.test([[:space:]]|$)' /etc/hosts || echo '127.0.0.2 ad.test' >> /etc/hosts

# 5. Build (when its sources changed) and start the proxy.
P=$RUN/ldapproxy
if [ ! -f "$P/LdapProxy.exe" ] || [ -n "$(find "$HERE/LdapProxy" -name '*.vb*' -newer "$P/LdapProxy.exe")" ]; then
  dotnet build "$HERE/LdapProxy/LdapProxy.vbproj" -nologo -v q -o "$P" \
    -p:BaseIntermediateOutputPath="$P/obj/" >"$RUN/ldapproxy-build.log" 2>&1 ||
    { cat "$RUN/ldapproxy-build.log" >&2; exit 1; }
fi
if ! { [ -f "$P/pid" ] && kill -0 "$(cat "$P/pid")" 2>/dev/null; }; then
  setsid nohup mono "$P/LdapProxy.exe" 127.0.0.2 389 127.0.0.1 389 AD DC=ad,DC=test \
    >"$P/proxy.log" 2>&1 < /dev/null &
  echo $! > "$P/pid"
fi
for i in $(seq 60); do (exec 3<>/dev/tcp/127.0.0.2/389) 2>/dev/null && break; sleep 0.5; done
(exec 3<>/dev/tcp/127.0.0.2/389) 2>/dev/null || { echo "LDAP proxy does not answer; see $P/proxy.log" >&2; exit 1; }

# 6. Nothing has to be exported: the program reaches the directory as LDAP://ad.test.
echo '# directory: no environment needed (ad.test -> 127.0.0.2 proxy -> samba 127.0.0.1:389)' > "$RUN/env.directory.sh"
echo "directory: samba on 127.0.0.1:389, LDAP proxy on 127.0.0.2:389 (ad.test)"
