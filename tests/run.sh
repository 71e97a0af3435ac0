#!/bin/bash
# Builds the program and its tests and runs the tests under Mono; needs an X display (xvfb-run).
cd "$(dirname "$0")/.." || exit 2
sh stubs/printer.sh
dotnet build tests/tests.vbproj -nologo -v q -clp:ErrorsOnly || exit 2
export PATH="$PWD/stubs:$PATH" MONO_IOMAP=all
out=tests/bin/Debug/net48
mono $out/xunit.console.exe $out/tests.dll -noappdomain "$@" | tee $out/xunit.log
sum=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' $out/xunit.log | tail -1 | tr -dc '0-9 ')
set -- $sum
[ -n "$1" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$(($1 - $2 - $3 - $4)) passed, $(($2 + $3)) failed"
[ $(($2 + $3)) = 0 ]
