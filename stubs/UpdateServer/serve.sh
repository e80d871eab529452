#!/usr/bin/env bash
# Update server stand-in: serve.sh FOLDER PORT INSTALLER
# Lays out FOLDER as the update server holds it: this folder's SoftwareUpdate tree, with the
# installer stand-in INSTALLER at each installer path that UpdateInformation.txt lists and each
# listed file's size written into the index. Then serves FOLDER on 127.0.0.1:PORT with python3's
# http.server.
set -eu
here=$(cd "$(dirname "$0")" && pwd)
www=$1 port=$2 installer=$3
rm -rf "$www"
mkdir -p "$www"
cp -r "$here/SoftwareUpdate" "$www/"
cd "$www/SoftwareUpdate/C4000"
awk -F, -v OFS=, -v installer="$installer" '
  NR > 1 && NF >= 9 {
    file = ($1 == "Firmware_C4000") ? $6 "/" $4 "/" $7 : $6 "/" $4 "/" $2 "/" $7
    if ($1 != "Firmware_C4000") system("mkdir -p \"" $6 "/" $4 "/" $2 "\" && cp \"" installer "\" \"" file "\"")
    size = "stat -c %s \"" file "\""
    size | getline $8
    close(size)
  }
  { print }' UpdateInformation.txt > UpdateInformation.new
mv UpdateInformation.new UpdateInformation.txt
exec python3 -m http.server "$port" --bind 127.0.0.1 --directory "$www"
