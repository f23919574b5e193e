#!/usr/bin/env bash
# Builds the program, its stand-ins and the tests, starts the forum stand-in, and runs the tests
# under Mono on Xvfb the way README's start command runs the program.
set -u
cd "$(dirname "$0")/.."
dotnet build tests/Tests.vbproj -v q -nologo || exit 1
mono stubs/ForumServer/bin/Debug/net48/ForumServer.exe 8080 > tests/bin/forum.log 2>&1 &
server=$!
trap 'kill $server' EXIT
for i in $(seq 100); do (echo > /dev/tcp/127.0.0.1/8080) 2>/dev/null && break; sleep 0.1; done
export MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit http_proxy=http://127.0.0.1:8080
export PATH="$PWD/stubs/Explorer/bin/Debug/net48:$PATH"
cd tests/bin/Debug/net48
timeout 600 xvfb-run -a -s "-screen 0 1024x768x24" mono nunit3-console.exe Tests.dll --inprocess --workers=0 --noresult --noheader | tee ../../run.log
result=${PIPESTATUS[0]}
# The plain closing line: N passed, N failed.
sed -n 's/.*Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' ../../run.log
exit $result
