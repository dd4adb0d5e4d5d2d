#!/usr/bin/env bash
# Builds both parts, the stand-ins and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build InFocus.sln -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
scratch=$(mktemp -d)
trap 'rm -rf "$scratch"' EXIT
# The tests keep their settings, mailbox and documents apart from a real installation's.
export HOME="$scratch" TMPDIR="$scratch" MONO_IOMAP=all MONO_REGISTRY_PATH="$scratch/registry" OUTLOOK_STANDIN_MAILBOX="$scratch/mailbox.xml" \
  WORD_STANDIN_DOCS="$scratch/docs" EXCEL_STANDIN_DOCS="$scratch/docs" PATH="$PWD/stubs/Explorer/bin/Debug/net48:$PATH"
xvfb-run -a -e "$scratch/xvfb.log" mono "$runner" tests/InFocus.Tests/bin/Debug/net48/InFocus.Tests.dll -noshadow -parallel none | tee "$scratch/out" || status=$?
grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*' "$scratch/out" | tail -1 |
  awk -F'[:,] *' '{ printf "tests: %d passed, %d failed\n", $2 - $6, $6 }'
[ -z "${status:-}" ] || { echo "Xvfb said:"; cat "$scratch/xvfb.log"; exit "$status"; }
