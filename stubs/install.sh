#!/bin/sh
# Stand-in for the product's installer, which is not part of this program: leaves on this machine
# what the installer leaves for the program (registry values, files), for a run of bin/DD4.exe
# under Mono with the device stand-in (stubs/native, units file in DD4_UNITS or stubs/units.txt).
# Usage: stubs/install.sh REGISTRY_FOLDER DATA_FOLDER
#   REGISTRY_FOLDER: Mono's file registry (MONO_REGISTRY_PATH); DATA_FOLDER: the device stand-in's
#   data folder (DD4_DATA). Each step below is one thing the installer leaves.
set -e
reg="${1:?usage: install.sh REGISTRY_FOLDER DATA_FOLDER}"
mkdir -p "$2"
data="$(cd "$2" && pwd)"
units="${DD4_UNITS:-$(dirname "$0")/units.txt}"

# regval KEY NAME VALUE: sets a string value under HKEY_LOCAL_MACHINE\KEY in Mono's file registry
# (<reg>/LocalMachine/<key path in lower case>/values.xml, the form Mono itself writes).
regval() {
  dir="$reg/LocalMachine/$(printf '%s' "$1" | tr 'A-Z\\' 'a-z/')"
  mkdir -p "$dir"
  [ -f "$dir/values.xml" ] || printf '<values>\n</values>\n' > "$dir/values.xml"
  v=$(printf '%s' "$3" | sed 's/&/\&amp;/g; s/</\&lt;/g; s/>/\&gt;/g; s/"/\&quot;/g')
  awk -v n="<value name=\"$2\"" -v line="<value name=\"$2\" type=\"string\">$v</value>" '
    index($0, n) == 1 { skip = 1 }
    skip { if (index($0, "</value>")) skip = 0; next }
    $0 == "</values>" { print line }
    { print }' "$dir/values.xml" > "$dir/values.xml.new"
  mv "$dir/values.xml.new" "$dir/values.xml"
}

# The simulated disks in the units file, numbered as the device stand-in numbers them: the system
# disk is the swap source; the swap disk's volume (its first letter, Z when the file has no swap
# disk) is a folder of the data folder, as the device stand-in maps "Z:\".
source_index=$(awk '$1 ~ /^(disk|raid1|duplicator|ezcopy)$/ { if ($1 == "disk" && / system( |$)/) { print n; exit } n++ }' "$units")
swap_letter=$(awk '$1 == "disk" && / swap( |$)/ && match($0, / letters=[A-Za-z]/) { print toupper(substr($0, RSTART + 9, 1)); exit }' "$units")
swap_volume="$data/drive-${swap_letter:-Z}/"
mkdir -p "$swap_volume"

# The EzBackup swap drives: the source disk and the swap drive that quick backups write to
# (Software\DPS\EzBackup\Swap\SourceDrive and \TargetDrive). Mono cannot open a drive letter, so
# the target's "Drive Letter" is the folder that stands for the swap drive's volume.
regval 'Software\DPS\EzBackup\Swap\SourceDrive' 'OsIndex' "${source_index:-0}"
regval 'Software\DPS\EzBackup\Swap\SourceDrive' 'Status' 'Valid'
regval 'Software\DPS\EzBackup\Swap\TargetDrive' 'Drive Letter' "$swap_volume"
regval 'Software\DPS\EzBackup\Swap\TargetDrive' 'Status' 'Valid'

# The program's key with the swap drives set up and the default backup schedule
# (as App.vb SetImageAndSnopShotDefaultSetting words it).
regval 'Software\DPS\DupliDisk-4' 'Initialization' 'Valid'
regval 'Software\DPS\DupliDisk-4' 'Schedule.Image' 'Weekly Every Sunday at 5:00 PM'
regval 'Software\DPS\DupliDisk-4' 'Schedule.Snapshot' 'Every 1 Hour'

# The product's version file, which the update library reads and updates, in the program's
# application data folder (APPDATAPATH: CommonApplicationData, /usr/share under Mono); left as it is
# when already installed, since it records the updates downloaded since.
appdata=/usr/share/DPS/DupliDisk-4
mkdir -p "$appdata"
[ -f "$appdata/CurrentVersionInformation.xml" ] || cp "$(dirname "$0")/CurrentVersionInformation.xml" "$appdata/"

# The key under which the program stores the user's details for log support
# (HKEY_LOCAL_MACHINE\Software\SOLROTIA\DupliDisk-4; SaveUserDataInTheRegistry opens it, it does
# not create it).
mkdir -p "$reg/LocalMachine/software/solrotia/duplidisk-4"

# The program's install folder: the device library keeps its log in <folder>EzImage\ when logging
# is switched on in the Preferences.
bin="$(cd "$(dirname "$0")/../bin" && pwd)"
regval 'Software\DPS\EzBackup' 'InstallDir' "$bin/"

# The program's shortcut in the install folder's Links folder, which the "Load at startup"
# preference copies into the all-users start-up folder: here a desktop entry that starts it.
mkdir -p "$bin/Links"
printf '[Desktop Entry]\nType=Application\nName=DupliDisk-4 Application\nExec="%s"\n' "$(dirname "$bin")/start.sh" > "$bin/Links/DupliDisk-4 Application.lnk"

# The drives registered at setup as source (the system disk) and target (the next plain disk), as
# the program registers a drive (Configuration.vb RegisterDevice): model, capacity and status.
awk '$1 == "disk" { m = ""; c = ""; for (i = 2; i <= NF; i++) { if ($i ~ /^model=/) m = substr($i, 7); if ($i ~ /^capacity=/) c = substr($i, 10) }
  gsub(/"/, "", m); sub(/G$/, " GB", c); print (/ system( |$)/ ? "SourceDrive" : "TargetDrive") "\t" m "\t" c }' "$units" |
while IFS="$(printf '\t')" read -r drive model capacity; do
  [ "$drive" = TargetDrive ] && [ -n "$target_done" ] && continue
  [ "$drive" = TargetDrive ] && target_done=1
  regval "Software\\DPS\\DupliDisk-4\\$drive" 'Device ID' "$model"
  regval "Software\\DPS\\DupliDisk-4\\$drive" 'Capacity' "$capacity"
  regval "Software\\DPS\\DupliDisk-4\\$drive" 'Status' 'Valid'
done
