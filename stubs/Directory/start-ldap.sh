#!/bin/sh
# Stand-in for the Active Directory server: Debian's OpenLDAP server (slapd) on 127.0.0.1,
# started empty (only the base entry) so that a test run adds its own users and groups.
# The msuser schema gives the AD classes and attributes (user, group, objectSid, mail...).
# Settings: LDAP_BASE (default dc=arksp,dc=test), LDAP_ADMIN_PW (default admin; the admin
# bind is cn=admin,<base>), LDAP_PORT (default 389), LDAP_DIR (default /tmp/arksp-ldap).
set -e
BASE="${LDAP_BASE:-dc=arksp,dc=test}"
PW="${LDAP_ADMIN_PW:-admin}"
PORT="${LDAP_PORT:-389}"
DIR="${LDAP_DIR:-/tmp/arksp-ldap}"
if [ ! -x /usr/sbin/slapd ] || ! command -v ldapadd >/dev/null 2>&1; then
  echo "slapd slapd/no_configuration boolean true" | debconf-set-selections
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q slapd ldap-utils >/dev/null
fi
service slapd stop >/dev/null 2>&1 || true
[ -f "$DIR/slapd.pid" ] && kill "$(cat "$DIR/slapd.pid")" 2>/dev/null && sleep 1
rm -rf "$DIR"; mkdir -p "$DIR/db"
S=/etc/ldap/schema
# AD matches objectSid by equality; Debian's msuser schema gives it no equality rule.
sed "/NAME 'objectSid'/a\\	EQUALITY octetStringMatch" $S/msuser.schema > "$DIR/msuser.schema"
cat > "$DIR/slapd.conf" <<CONF
include $S/core.schema
include $S/cosine.schema
include $S/inetorgperson.schema
include $S/nis.schema
include $DIR/msuser.schema
modulepath /usr/lib/ldap
moduleload back_mdb
pidfile $DIR/slapd.pid
database mdb
suffix "$BASE"
rootdn "cn=admin,$BASE"
rootpw $PW
directory $DIR/db
access to * by * read
CONF
/usr/sbin/slapd -f "$DIR/slapd.conf" -h "ldap://127.0.0.1:$PORT/"
DC=$(echo "$BASE" | sed 's/^dc=\([^,]*\).*/\1/')
for i in 1 2 3 4 5 6 7 8 9 10; do
  printf 'dn: %s\nobjectClass: dcObject\nobjectClass: organization\no: %s\ndc: %s\n' "$BASE" "$DC" "$DC" |
    ldapadd -x -H "ldap://127.0.0.1:$PORT/" -D "cn=admin,$BASE" -w "$PW" >/dev/null 2>&1 && exit 0
  sleep 0.5
done
echo "slapd did not start on 127.0.0.1:$PORT" >&2; exit 1
