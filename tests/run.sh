#!/usr/bin/env bash
# Builds the add-in, the stand-ins and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build obtevan.slnx -nologo -v q
export MONO_IOMAP=all
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# The settings go to %APPDATA%, which is ~/.config under Mono: a fresh one for every run.
export HOME="$(mktemp -d)"
export TEMP="$HOME/tmp"
mkdir -p "$TEMP"
unset XDG_CONFIG_HOME
# What the add-in hands to xdg-open or starts as MISATRO2014.exe is written to $HOME/started.txt.
mkdir -p "$HOME/bin"
for program in xdg-open MISATRO2014.exe; do
  printf '#!/bin/sh\nprintf "%%s\\n" "%s $*" >> "$HOME/started.txt"\n' "$program" > "$HOME/bin/$program"
  chmod +x "$HOME/bin/$program"
done
export PATH="$HOME/bin:$PATH"
cd tests/bin/Debug/net48
set +e
xvfb-run -a mono "$runner" obtevan.Tests.dll -noshadow -parallel none -xml "$HOME/result.xml"
rc=$?
set -e
python3 - "$HOME/result.xml" <<'PY'
import sys, xml.etree.ElementTree as E
a = E.parse(sys.argv[1]).getroot().find('assembly')
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $rc
