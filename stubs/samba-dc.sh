#!/bin/bash
# The local Active Directory domain: Samba's AD DC from Debian's packages, the real thing.
#   stubs/samba-dc.sh start   installs what it needs, provisions EXAMPLE.COM (DC=example,DC=com)
#                             anew in $DC_DIR (/tmp/oupasswords-dc), lets anonymous clients read it,
#                             sets maxPwdAge to 42 days, adds the sample data, starts Samba on
#                             127.0.0.1:389 and waits until it answers
#   stubs/samba-dc.sh stop    stops it by its pid
set -e
DIR=${DC_DIR:-/tmp/oupasswords-dc}
BASE=DC=example,DC=com

if [ "$1" = stop ]; then
    [ -f "$DIR/samba.pid" ] && kill "$(cat "$DIR/samba.pid")" 2>/dev/null || true
    exit 0
fi

if ! command -v samba >/dev/null || ! command -v ldbmodify >/dev/null || ! command -v ldapsearch >/dev/null; then
    apt-get update -q >/dev/null
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q samba samba-ad-dc samba-ad-provision samba-dsdb-modules ldb-tools ldap-utils >/dev/null
fi
"$0" stop
rm -rf "$DIR" && mkdir -p "$DIR" && : > "$DIR/empty.conf"
samba-tool domain provision -s "$DIR/empty.conf" --targetdir="$DIR" --realm=EXAMPLE.COM --domain=EXAMPLE \
    --server-role=dc --dns-backend=NONE --host-ip=127.0.0.1 --adminpass='Adm1n-Pass!' \
    --option="server services=ldap" --option="interfaces=lo" --option="bind interfaces only=yes" >/dev/null 2>&1
SAM="$DIR/private/sam.ldb"
tool() { samba-tool "$@" -H "$SAM" >/dev/null; }
tool forest directory_service dsheuristics 0000002
tool dsacl set --objectdn=$BASE --sddl='(A;CI;RPLCLORC;;;AN)'
tool domain passwordsettings set --max-pwd-age=42 --complexity=off

# Sample data: nested OUs, a plain container, a group and an empty OU.
for ou in OU=Company OU=Sales,OU=Company OU=Support,OU=Company OU=Empty; do tool ou create "$ou,$BASE"; done
ldbadd -H "$SAM" >/dev/null <<LDIF
dn: CN=Servers,$BASE
objectClass: container
LDIF
tool group add Mailers --groupou=OU=Company
# user, OU, hundredths of days since the password was set, mail address ("-": none)
while read -r user ou days mail; do
    if [ "$mail" = - ]; then tool user create "$user" 'Us3r-Pass!' --userou="$ou"
    else tool user create "$user" 'Us3r-Pass!' --userou="$ou" --mail-address="$mail"; fi
    # FILETIME: 100-ns ticks since 1601-01-01, stored past the LDAP check by a local control.
    filetime=$(( ($(date +%s) - days * 864 + 11644473600) * 10000000 ))
    ldbmodify -H "$SAM" --controls=local_oid:1.3.6.1.4.1.7165.4.3.12:0 >/dev/null <<LDIF
dn: CN=$user,$ou,$BASE
changetype: modify
replace: pwdLastSet
pwdLastSet: $filetime
LDIF
done <<USERS
alice OU=Sales,OU=Company 100 alice@example.com
bob OU=Sales,OU=Company 4000 bob@example.com
carol OU=Support,OU=Company 4150 carol@example.com
dave OU=Support,OU=Company 5000 dave@example.com
erin OU=Support,OU=Company 4000 -
frank OU=Support,OU=Company 5000 frank@example.com
grace OU=Support,OU=Company 5000 grace@example.com
heidi CN=Servers 4000 heidi@example.com
USERS
tool user disable frank
# grace's password never expires: NORMAL_ACCOUNT (512) + DONT_EXPIRE_PASSWORD (65536).
ldbmodify -H "$SAM" >/dev/null <<LDIF
dn: CN=grace,OU=Support,OU=Company,$BASE
changetype: modify
replace: userAccountControl
userAccountControl: 66048
LDIF

samba -s "$DIR/etc/smb.conf" -F -M single > "$DIR/samba.log" 2>&1 &
echo $! > "$DIR/samba.pid"
for _ in $(seq 60); do
    ldapsearch -x -H ldap://127.0.0.1 -b "" -s base defaultNamingContext >/dev/null 2>&1 && exit 0
    sleep 0.5
done
echo "samba did not answer; see $DIR/samba.log" >&2
exit 1
