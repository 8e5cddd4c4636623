#!/usr/bin/env bash
# Starts CopyDesign.exe on a fresh copy of the sample design (stubs/sample), with the 13 positional
# arguments as the add-in sends them. Needs a display (DISPLAY, or run it under xvfb-run -a).
#   ./start-sample.sh [copy-folder]   (default: a new folder under /tmp)
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
exe="$top/build/Addins/CopyDesign.exe"
[ -f "$exe" ] || { echo "build first: dotnet build CopyDesign.slnx" >&2; exit 1; }
work=${1:-$(mktemp -d /tmp/sample.XXXXXX)}
mkdir -p "$work"; cp -r "$top/stubs/sample/." "$work/"
# The add-in writes the project's libraries to a temp list file, one "name;path" a line.
echo "Library;$work/Library" > "$work/LibraryList.lst"

# Mono-only: Mono's settings provider saves every setting not changed in a run as an empty value on
# My.Settings.Save(), so a start with no user.config ends in Enum.Parse(""). A user.config holding the
# defaults of My/Settings.Designer.vb avoids it (see README).
hash=$(printf '%s' "file://$exe" | sha1sum | cut -c1-40)
cfg="${XDG_DATA_HOME:-$HOME/.local/share}/CopyDesign/CopyDesign.exe_Url_$hash"
if [ ! -f "$cfg/user.config" ]; then
  mkdir -p "$cfg"
  sec='System.Configuration.%s, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089'
  {
    printf '<?xml version="1.0" encoding="utf-8"?><configuration><configSections><sectionGroup name="userSettings" type="%s">' "$(printf "$sec" UserSettingsGroup)"
    printf '<section name="TorbeNo.My.MySettings" type="%s" requirePermission="false" /></sectionGroup></configSections><userSettings><TorbeNo.My.MySettings>' "$(printf "$sec" ClientSettingsSection)"
    awk 'match($0, /DefaultSettingValueAttribute\("[^"]*"\)/) { v = substr($0, RSTART + 30, RLENGTH - 32); getline; n = $0
         sub(/.*Property +/, "", n); sub(/\(.*/, "", n)
         printf "<setting name=\"%s\" serializeAs=\"String\"><value>%s</value></setting>", n, v }' "$top/001_TorbeNo/src/My/Settings.Designer.vb"
    printf '</TorbeNo.My.MySettings></userSettings></configuration>\n'
  } > "$cfg/user.config"
fi

cd "$top/build/Addins"
echo "design copy: $work"
# 0 design, 1 migration state, 2 licence (False: the licence stand-in refuses), 3 project file,
# 4 content centre folder, 5 content centre library folder, 6 ignore list, 7 workspace, 8 design data,
# 9 library list file, 10 project name, 11 workgroup list file, 12 vault type
exec env MONO_IOMAP=all mono CopyDesign.exe "$work/Frame.iam" "0" "False" "$work/Sample.ipj" \
  "$work/Content Center Files" "$work/Content Center Libraries" "<EMPTY>" "$work" "$work/Design Data" \
  "$work/LibraryList.lst" "Sample" "<EMPTY>" "0"
