#!/bin/bash
# Stops the Dovecot and Postfix that start.sh started from this state folder, by process id:
# each master leads its own process group; TERM the group, then KILL what is left.
# Usage: stop.sh [statedir]
set -e
S=${1:-/tmp/emlp-mail}
group_alive() { # a process of group $1 that is not a zombie (after "pid (name) ": state ppid pgrp)
  cat /proc/[0-9]*/stat 2>/dev/null | sed 's/.*) //' | awk -v g="$1" '$3 == g && $1 != "Z" { f = 1 } END { exit !f }'
}
for f in "$S/dovecot/run/master.pid" "$S/postfix/queue/pid/master.pid"; do
  pid=$(tr -d ' ' 2>/dev/null < "$f") || continue
  [ -n "$pid" ] && group_alive "$pid" || continue   # the master's pid is its group's id
  case $(cat "/proc/$pid/comm" 2>/dev/null || echo gone) in dovecot|master|gone) ;; *) continue ;; esac  # not a reused pid
  kill -TERM -- "-$pid" 2>/dev/null || true
  for i in $(seq 50); do group_alive "$pid" || break; sleep 0.1; done
  if group_alive "$pid"; then kill -KILL -- "-$pid" 2>/dev/null || true; sleep 0.2; fi
  echo "Stopped ${f#$S/} group $pid"
done
