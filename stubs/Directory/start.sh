#!/bin/bash
# Stands in for the Active Directory server: starts Debian's slapd on 127.0.0.1:${DIRECTORY_PORT:-3890}
# with a fresh database loaded from directory.ldif. Stops an instance this script started before.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
port=${DIRECTORY_PORT:-3890}
run=${DIRECTORY_RUN:-/tmp/k2-directory}
[ -f "$run/slapd.pid" ] && kill "$(cat "$run/slapd.pid")" 2>/dev/null && sleep 0.5 || true
rm -rf "$run" && mkdir -p "$run/db"
# msuser.schema gives sAMAccountName and objectCategory no equality rule, so AD's filters on them
# could not match. The copy compares both without case (sAMAccountName also by substring, as AD's
# "starts with" searches need); objectCategory holds its DN as a string,
# so that the short names AD accepts in filters ("person") parse and slapd.conf's rwm can map them.
sed -e "/NAME 'sAMAccountName'/{n;s/SYNTAX/EQUALITY caseIgnoreMatch SUBSTR caseIgnoreSubstringsMatch SYNTAX/}" \
    -e "/NAME 'objectCategory'/{n;s/SYNTAX '1.3.6.1.4.1.1466.115.121.1.12'/EQUALITY caseIgnoreMatch SYNTAX '1.3.6.1.4.1.1466.115.121.1.15'/}" \
    /etc/ldap/schema/msuser.schema > "$run/msuser.schema"
sed -e "s#@RUN@#$run#g" -e "s#@SCHEMA@#$here#g" "$here/slapd.conf" > "$run/slapd.conf"
slapadd -q -f "$run/slapd.conf" -l "$here/directory.ldif"
slapd -f "$run/slapd.conf" -h "ldap://127.0.0.1:$port/"
for i in $(seq 50); do
    ldapsearch -x -H "ldap://127.0.0.1:$port" -b "DC=corp,DC=example" -s base dn >/dev/null 2>&1 && { echo "directory ready on ldap://127.0.0.1:$port"; exit 0; }
    sleep 0.2
done
echo "directory did not start" >&2; exit 1
