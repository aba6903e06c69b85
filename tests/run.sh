#!/usr/bin/env bash
# Builds everything and runs the tests under Mono; ends with the line 'N passed, N failed'.
set -uo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
cd "$root"
export MONO_IOMAP=all
dotnet build QPack.slnx -nologo -v q -clp:ErrorsOnly || exit 1
# The web applications that the tests call over HTTP; serving them starts PostgreSQL with the schema.
for site in preview app qpackserv; do QPACK_NO_BUILD=1 bash serve.sh "$site" >/dev/null || exit 1; done
trap 'bash serve.sh stop' EXIT
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
out=$(mktemp)
(cd tests/bin/Debug/net48 && xvfb-run -a mono "$runner" Tests.dll -noshadow "$@") 2>&1 | tee "$out"
total=$(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$out" | tail -1)
rm -f "$out"
[ -n "$total" ] || { echo "0 passed, 1 failed"; exit 1; }
read -r t e f <<<"$total"
echo "$((t - f)) passed, $((f + e)) failed"
[ "$f" = 0 ] && [ "$e" = 0 ]
