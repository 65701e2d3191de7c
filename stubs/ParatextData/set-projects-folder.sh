#!/bin/sh
# The host installer's part: records where the translation projects are, as the installed host program
# does, in the registry value the programs read (HKLM SOFTWARE\Paratext\8 Settings_Directory and its
# WOW6432Node twin, which the programs read as the 32-bit view). Under Mono the registry is emulated in files:
# LocalMachine keys are folders under /etc/mono/registry/LocalMachine (key names in lower case), each
# with its values in values.xml.
# Usage: set-projects-folder.sh [projects folder]   (default: the sample projects beside this script)
set -e
here=$(cd "$(dirname "$0")" && pwd)
folder=$(cd "${1:-$here/SampleProjects}" && pwd)
root=${MONO_REGISTRY_ROOT:-/etc/mono/registry}/LocalMachine/software
for key in "$root/paratext/8" "$root/wow6432node/paratext/8"; do
	mkdir -p "$key"
	cat > "$key/values.xml" <<XML
<values>
<value name="Settings_Directory"
type="string">$folder</value>
</values>
XML
done
echo "Settings_Directory = $folder"
