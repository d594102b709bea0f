#!/bin/bash
# Builds the patcher and starts it against a stand-in Xfire install (see README.md).
set -e
cd "$(dirname "$0")"
bash stubs/build.sh
dotnet build src -nologo -v q
standin=${XFIRE_STANDIN:-$HOME/.renxfire-standin}
install=$standin/Xfire
mkdir -p "$install" "$standin/registry/LocalMachine/software/xfire"
cp --remove-destination stubs/bin/xfire.exe "$install/xfire.exe"
[ -e "$install/xfire_games.ini" ] || cp stubs/xfire_games.ini "$install/"
cat > "$standin/registry/LocalMachine/software/xfire/values.xml" <<XML
<values>
<value name="" type="string">$install</value>
</values>
XML
pgrep -x xfire.exe > /dev/null || (cd "$install" && setsid -f ./xfire.exe > /dev/null 2>&1)
export MONO_REGISTRY_PATH=$standin/registry MONO_IOMAP=all LD_LIBRARY_PATH=$PWD/stubs/bin
exec mono src/bin/Debug/net48/RenXfirePatcher.exe
