#!/bin/sh
# Builds the program, the stand-ins and the tests, then runs every test under Mono
# (in Xvfb where there is no screen). Exits non-zero when the build or a test fails.
set -e
cd "$(dirname "$0")"
dotnet build AlroRia.slnx -nologo -v quiet
[ -d /windows ] || mkdir -p /windows
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
run="mono $runner tests/SolveVex.Tests/bin/Debug/net48/SolveVex.Tests.dll tests/AlroRiaKR.Tests/bin/Debug/net48/AlroRiaKR.Tests.dll -noshadow"
export MONO_IOMAP=all FONTCONFIG_FILE="$PWD/fonts.conf"
if [ -z "$DISPLAY" ]; then run="xvfb-run -a -s '-screen 0 640x480x24' $run"; fi
status=0
sh -c "$run" > test-output.log 2>&1 || status=$?
cat test-output.log
awk '/Total: /{gsub(",","");for(i=1;i<=NF;i++){if($i=="Total:")t+=$(i+1);if($i=="Failed:")f+=$(i+1);if($i=="Errors:")f+=$(i+1)}} END{print "tests: " t-f " passed, " f " failed"}' test-output.log
rm -f test-output.log
exit $status
