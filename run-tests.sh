#!/usr/bin/env bash
# Builds the solution and runs the tests under Xvfb; ends with the line "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=es_ES.UTF-8 DOTNET_CLI_UI_LANGUAGE=en
log=$(mktemp)
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test VELROLIX.sln -c Release 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
summary=$(awk '/^(Passed|Failed)! +- +Failed:/ { gsub(",", ""); f += $4; p += $6; s += $8; n++ }
               END { printf "%d passed, %d failed\n", p, f; exit (n == 0) ? 3 : 0 }' "$log")
arc=$?; rm -f "$log"; echo "$summary"
if [ "$rc" -eq 0 ] && [ "$arc" -ne 0 ]; then rc=3; fi
exit "$rc"
