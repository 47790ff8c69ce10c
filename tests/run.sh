#!/usr/bin/env bash
# Builds everything and runs all tests under Mono; exits non-zero when the build or a test fails.
set -eu
cd "$(dirname "$0")/.."
dotnet build Backend.sln -nologo -v q
export MONO_IOMAP=all
# No sound card here: ALSA's default device discards, else Mono spins a pool thread for good on each message box's sound.
export ALSA_CONFIG_PATH=$(mktemp)
printf 'pcm.!default { type null }\nctl.!default { type hw card 0 }\n' >"$ALSA_CONFIG_PATH"
# The SQL Server stand-in (stubs/SqlServer) on a free port with a temp data folder; tests read SQLSTANDIN_*.
# Its login is blank: SolneRel's stored user and password read back blank while their key is the hidden placeholder.
export SQLSTANDIN_PORT=$(python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
export SQLSTANDIN_USER= SQLSTANDIN_PASSWORD= SQLSTANDIN_DATA=$(mktemp -d)
# master's file is master.mdf in the data folder, so remote slots find REMOTEDBAVE in its DBS_DD (README install step).
mkdir "$SQLSTANDIN_DATA/DBS_DD" && cp 003_REMOTEDBAVE/src/bin/Debug/{REMOTEDBAVE.exe,REMOTEDBAVE.exe.config,VdiDotNet.dll,Vdi.dll} "$SQLSTANDIN_DATA/DBS_DD/"
mono stubs/SqlServer/bin/Debug/SqlServer.exe --port "$SQLSTANDIN_PORT" --data "$SQLSTANDIN_DATA" --user "$SQLSTANDIN_USER" --password "$SQLSTANDIN_PASSWORD" --masterfile master.mdf >"$SQLSTANDIN_DATA.log" 2>&1 &
sqlstandin=$!
# The real FTP, FTPS, SMTP and SFTP peers on 127.0.0.1; registry and event log in temp stores.
. tests/peers.sh
export MONO_REGISTRY_PATH=$(mktemp -d) MONO_EVENTLOG_TYPE=local:$(mktemp -d)
trap 'kill $sqlstandin 2>/dev/null; peers_stop; rm -rf "$SQLSTANDIN_DATA" "$SQLSTANDIN_DATA.log" "$ALSA_CONFIG_PATH" "$MONO_REGISTRY_PATH" "${MONO_EVENTLOG_TYPE#local:}"' EXIT
for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$SQLSTANDIN_PORT") 2>/dev/null && break; sleep 0.2; done
# The runner runs from the VB tests' folder: it is the entry assembly, so that is the program's folder (TESTFTP.txt).
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/* tests/bin/VbTests/
runner=tests/bin/VbTests/xunit.console.exe
set +e
xvfb-run -a mono "$runner" tests/bin/VbTests/VbTests.dll tests/bin/CsTests/CsTests.dll -noappdomain -parallel none -xml tests/bin/results.xml
rc=$?
set -e
python3 - <<'PY'
import xml.etree.ElementTree as ET
r = ET.parse("tests/bin/results.xml").getroot()
t = lambda k: sum(int(a.get(k, 0)) for a in r.iter("assembly"))
print(f"{t('passed')} passed, {t('failed') + t('errors')} failed, {t('skipped')} skipped")
PY
exit $rc
