#!/usr/bin/env bash
# Readies the stand-ins (see README): builds the user32 stand-in, maps "user32" to it for Mono in
# each program .config given, starts the FTP and web stand-ins (stubs/servers.py) unless they
# already answer, and makes the SSTV stand-in's folders.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
export EASYPAL_STUB="${EASYPAL_STUB:-/tmp/easypal-stub}"
mkdir -p "$EASYPAL_STUB"
gcc -shared -fPIC -O2 -o "$EASYPAL_STUB/libuser32.so" "$here/user32.c"
for config in "$@"; do
  grep -q 'dllmap dll="user32"' "$config" ||
    sed -i "s#<configuration>#<configuration>\n  <dllmap dll=\"user32\" target=\"$EASYPAL_STUB/libuser32.so\" />#" "$config"
done
if ! (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null; then
  nohup /usr/bin/python3 "$here/servers.py" > "$EASYPAL_STUB/servers.log" 2>&1 &
  for _ in $(seq 50); do
    (exec 3<>/dev/tcp/127.0.0.1/80) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/21) 2>/dev/null && break
    sleep 0.2
  done
fi
/usr/bin/python3 "$here/easypal.py" folders
