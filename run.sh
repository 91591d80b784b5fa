#!/bin/sh
# Builds everything, then runs the tests, Expense or the calculator example under Mono.
# Usage: ./run.sh test | expense | calculator
set -e
cd "$(dirname "$0")"
mkdir -p build
gcc -shared -fPIC -o build/libcoredll.so stubs/coredll/coredll.c
dotnet build Build.sln -nologo -v quiet
export LD_LIBRARY_PATH="$PWD/build${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    stubs/device-screen.sh :99
    export DISPLAY=:99
fi
mkdir -p "/My Documents" "/Application Data"
case "$1" in
    test) dotnet test Build.sln --no-build -nologo -- RunConfiguration.MaxCpuCount=1 ;;
    expense) exec mono 002_Expense/src/bin/Debug/net48/Expense.exe ;;
    calculator) exec mono 001_WelreraComponentsWindowsCEGUI/example/bin/Debug/net48/CalculatorExample.exe ;;
    *) echo "usage: $0 test | expense | calculator" >&2; exit 2 ;;
esac
