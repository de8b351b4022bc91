#!/bin/bash
# Stands in for the Active Directory server: stops the slapd that start.sh started.
run=${DIRECTORY_RUN:-/tmp/k2-directory}
[ -f "$run/slapd.pid" ] && kill "$(cat "$run/slapd.pid")" 2>/dev/null; true
