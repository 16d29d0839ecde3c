#!/usr/bin/env bash
# Builds everything (both sites, the stubs, the tests), starts both sites with start.sh on free
# loopback ports, runs the tests against them under Mono, stops the servers and exits with the
# test runner's status.
set -u
cd "$(dirname "$0")"
dotnet build UltimateMenu.slnx -nologo -v q || exit 1
read -r PORT FCGI_PORT < <(python3 -c 'import socket
s=[socket.socket() for _ in range(2)]
[x.bind(("127.0.0.1", 0)) for x in s]
print(*[x.getsockname()[1] for x in s])')
export PORT FCGI_PORT
log=$(mktemp)
./start.sh > "$log" 2>&1 &
server=$!
for _ in $(seq 60); do
  curl -sf -o /dev/null --max-time 60 "http://127.0.0.1:$PORT/Alaska.aspx" && break
  sleep 2
done
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
out=$(mktemp)
TEST_BASE_URL="http://127.0.0.1:$PORT" MONO_IOMAP=all mono "$runner" tests/bin/Debug/net48/Tests.dll -parallel none | tee "$out"
status=${PIPESTATUS[0]}
kill "$server"; wait "$server"
[ "$status" = 0 ] || { echo "== server log =="; cat "$log"; }
awk -F'[:,] *' '/Total: /{print "tests: " $2-$4-$6-$8 " passed, " $4+$6 " failed"}' "$out" | tail -1
rm -f "$log" "$out"
exit "$status"
