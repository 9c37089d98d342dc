#!/usr/bin/env bash
# Stand-in for the Windows domain controller: starts Debian's Samba as an AD DC that serves
# LDAP only, on the loopback interface (port 389), provisioned once into a folder of its own. Safe to run again.
# The realm and administrator password are this script's own, in stubs/ad.env, where the stub
# directory classes (stubs/DirectoryServices) read them too.
set -euo pipefail
. "$(dirname "$0")/ad.env"
DIR=${SAMBA_DC_DIR:-/var/tmp/security-dc}
REALM=${AD_DOMAIN^^}
PASS=$AD_PASSWORD
if [ ! -f "$DIR/etc/smb.conf" ]; then
    rm -rf "$DIR"; mkdir -p "$DIR/etc" "$DIR/private" "$DIR/state" "$DIR/cache" "$DIR/lock"
    printf '[global]\n' > "$DIR/etc/smb.conf.in"
    samba-tool domain provision --configfile="$DIR/etc/smb.conf.in" --targetdir="$DIR" \
        --realm=$REALM --domain=${REALM%%.*} --server-role=dc --dns-backend=NONE \
        --adminpass="$PASS" \
        --option="server services = ldap" --option="interfaces = lo" \
        --option="bind interfaces only = yes" > "$DIR/provision.log" 2>&1
    # provision leaves this option out of smb.conf; a simple bind without TLS needs it
    sed -i 's/^\[global\]$/[global]\n\tldap server require strong auth = no/' "$DIR/etc/smb.conf"
fi
if ! pgrep -f "samba -D -s $DIR/etc/smb.conf" > /dev/null; then
    samba -D -s "$DIR/etc/smb.conf"
fi
for i in $(seq 1 60); do
    if ldapsearch -x -H "ldap://$AD_SERVER" -D "$AD_USER@$REALM" -w "$PASS" \
        -b "" -s base dn > /dev/null 2>&1; then
        echo "samba DC ready on ldap://$AD_SERVER"; exit 0
    fi
    sleep 1
done
echo "samba DC did not answer" >&2; exit 1
