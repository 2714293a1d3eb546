#!/bin/bash
# Seed data of the directory stand-in (see start.sh): printer locations and groups under
# OU=Printers, the user who runs the programs, this computer (and a group holding it) and the
# client account.
set -e
dir=$1 conf=$2 base=$3
H="-H $dir/private/sam.ldb"
user=$(id -un)
host=$(hostname)
cfg=CN=Configuration,$base
ldbmodify $H <<LDIF >/dev/null
dn: CN=Directory Service,CN=Windows NT,CN=Services,$cfg
changetype: modify
replace: dSHeuristics
dSHeuristics: 0000002
LDIF
for dn in $base CN=Schema,$cfg; do samba-tool dsacl set $H --objectdn=$dn --sddl='(A;CI;RPLCLORC;;;AN)' >/dev/null; done

info() { printf 'Description:%s\r\nPrintServer:%s\r\nShare:%s\r\nAutoConnect:%s\r\nDefaultPrinter:%s\r\nDisabled:%s\r\n' "$@" | base64 -w0; }
ou() { printf 'dn: %s\nobjectClass: organizationalUnit\n\n' "$1"; }
group() { printf 'dn: CN=%s,%s\nobjectClass: group\nsAMAccountName: %s\ninfo:: %s\n\n' "$1" "$2" "$1" "$3"; }
R=OU=Printers,$base
{
  ou "$R"; ou "OU=London,$R"; ou "OU=Floor1,OU=London,$R"; ou "OU=Paris,$R"
  group PRN-LON-MAIN "OU=London,$R" "$(info 'London Main' printsrv1 LON-MAIN False False False)"
  group PRN-LON-F1-A "OU=Floor1,OU=London,$R" "$(info 'London Floor 1 A' printsrv1 LON-F1-A True True False)"
  group PRN-LON-F1-B "OU=Floor1,OU=London,$R" "$(info 'London Floor 1 B' printsrv1 LON-F1-B True False False)"
  group PRN-LON-F1-OFF "OU=Floor1,OU=London,$R" "$(info 'London Floor 1 Off' printsrv1 LON-F1-OFF False False True)"
  group PRN-PAR-1 "OU=Paris,$R" "$(info 'Paris 1' printsrv2 PAR-1 True False False)"
} | ldbadd $H >/dev/null

samba-tool user create "$user" 'Us3rPass!word' -s "$conf" >/dev/null
samba-tool user create pcmclient 'Cl1entPass!word' -s "$conf" >/dev/null
samba-tool group addmembers "Domain Admins" pcmclient -s "$conf" >/dev/null
samba-tool computer create "$host" -s "$conf" >/dev/null
samba-tool group add PCM-KeepPrinters -s "$conf" >/dev/null
samba-tool group addmembers PCM-KeepPrinters "$host\$" -s "$conf" >/dev/null

guid() { ldbsearch $H -b "$1" -s base objectGUID | sed -n 's/^objectGUID: //p'; }
upper() { echo "$1" | tr a-f A-F; }
ldbmodify $H <<LDIF >/dev/null
dn: CN=$user,CN=Users,$base
changetype: modify
replace: comment
comment: $(upper "$(guid "CN=PRN-PAR-1,OU=Paris,$R")")|$(guid "CN=PRN-LON-MAIN,OU=London,$R")

dn: CN=$host,CN=Computers,$base
changetype: modify
replace: comment
comment: $(guid "CN=PRN-LON-MAIN,OU=London,$R")
-
replace: location
location: $(guid "OU=Floor1,OU=London,$R")
LDIF
