#!/usr/bin/env bash
# Builds the site and its stand-ins and serves them on 127.0.0.1 until stopped (Ctrl-C).
# "./run.sh test" runs the tests against them instead, then stops them.
set -e
cd "$(dirname "$0")"
for project in src/App.vbproj stubs/SignIn/SignIn.vbproj stubs/SqlServer/SqlServer.vbproj tests/Tests.vbproj; do
  dotnet build --nologo -v q "$project"
done
mkdir -p .run
trap 'kill $pids 2>/dev/null' EXIT
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll 14330 db/RelieveRequest.sql stubs/SqlServer/SampleRows.sql &
pids=$!
fastcgi-mono-server4 /applications=/:"$PWD"/src/ /socket=tcp:127.0.0.1:9088 &
pids="$pids $!"
nginx -p "$PWD"/.run/ -c "$PWD"/nginx.conf &
pids="$pids $!"
site=http://127.0.0.1:8088
for try in $(seq 60); do
  (: </dev/tcp/127.0.0.1/8088 </dev/tcp/127.0.0.1/9088 </dev/tcp/127.0.0.1/14330) 2>/dev/null && break
  sleep 1
done
if [ "$1" = test ]; then
  dotnet test --no-build tests/Tests.vbproj
else
  echo "Signed in at outlet W1 (sign-in stand-in): $site/SignIn.ashx?OutletCode=W1"
  echo "From module NSPB, outlet W2: $site/NS/RelieveRequestList.aspx?module=NSPB&oucode=W2"
  wait
fi
