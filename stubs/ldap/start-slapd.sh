#!/usr/bin/env bash
# Starts the directory stand-in (OpenLDAP slapd on 127.0.0.1:389) afresh with people.ldif.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
run=/tmp/postroom-ldap
[ -f $run/slapd.pid ] && kill "$(cat $run/slapd.pid)" 2>/dev/null && sleep 1
rm -rf $run && mkdir -p $run/data
slapadd -q -f "$here/slapd.conf" -l "$here/people.ldif"
slapd -f "$here/slapd.conf" -h ldap://127.0.0.1:389/
