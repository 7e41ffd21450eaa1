#!/bin/bash
# Builds everything, then runs every test inside the stand-in lab (stubs/tnet300/lab.sh, needs
# root): the SNMP tests talk to its players. Forms open under Xvfb.
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build NortaLor.sln
trap 'bash stubs/tnet300/lab.sh stop' EXIT
bash stubs/tnet300/lab.sh start 2 --plain
ip netns exec tnet-loader xvfb-run -a dotnet test NortaLor.sln --no-build
