#!/bin/bash
# Stand-in for the domain's Active Directory: Samba's AD domain controller (Debian's samba,
# samba-ad-dc), for the domain corp.example, listening on loopback only. Simple binds are allowed
# without TLS and anonymous reads stand in for the Windows logon's own ticket. Safe to call when
# the DC already runs. Seeds the printer locations, groups and accounts of seed.ldif.sh once.
set -e
here=$(cd "$(dirname "$0")" && pwd)
dir=${PCM_AD_DIR:-/var/lib/pcm-ad}
conf=$dir/etc/smb.conf
realm=CORP.EXAMPLE
base=DC=corp,DC=example
grep -q " corp.example$" /etc/hosts || echo "127.0.0.1 corp.example" >> /etc/hosts
getent hosts "$(hostname)" | grep -q '^127\.' || echo "127.0.0.1 $(hostname)" >> /etc/hosts

if [ ! -f "$dir/private/sam.ldb" ]; then
  mkdir -p "$dir"
  samba-tool domain provision --targetdir="$dir" --realm=$realm --domain=CORP --host-name=DC1 \
    --server-role=dc --dns-backend=NONE --adminpass='Adm1nPass!word' \
    --option="interfaces=lo" --option="bind interfaces only=yes" \
    --option="server services = ldap, cldap, kdc" > "$dir/provision.log" 2>&1
  sed -i '/^\[global\]/a\\tldap server require strong auth = no' "$conf"
fi
if ! timeout 3 bash -c "</dev/tcp/127.0.0.1/389" 2>/dev/null; then
  samba -s "$conf"
  for i in $(seq 60); do timeout 1 bash -c "</dev/tcp/127.0.0.1/389" 2>/dev/null && break; sleep 1; done
fi
if [ ! -f "$dir/seeded" ]; then
  "$here/seed.sh" "$dir" "$conf" "$base"
  touch "$dir/seeded"
fi
