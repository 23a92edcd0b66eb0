#!/usr/bin/env bash
# Builds the program, the stand-in server and the tests, starts two stand-in servers (one with a
# small allowance) and runs the tests under Xvfb. Optional argument: part of a test's name.
set -e
cd "$(dirname "$0")/.."
dotnet build stubs/FanfouStub -nologo -v q
dotnet build tests/prjFanhe2.Tests -nologo -v q
stub=stubs/FanfouStub/bin/Debug/net48/FanfouStub.exe
mono $stub 18080 100000 3600 & s1=$!
mono $stub 18081 4 3 & s2=$!
trap 'kill $s1 $s2 2>/dev/null' EXIT
sleep 2
export MONO_IOMAP=all PATH="$PWD/stubs:$PATH"
xvfb-run -a mono tests/prjFanhe2.Tests/bin/Debug/net48/prjFanhe2.Tests.exe "$@"
