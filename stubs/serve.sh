#!/usr/bin/env bash
# Replacement for the download server: builds the game-client stand-in (stubs/samp), packs it into
# installer_zipped_files.zip inside a subfolder, serves that from 127.0.0.1 at the path the program
# names, and writes the local URL into the built program's WinFormsApp2.exe.config.
# Usage: bash stubs/serve.sh [port]   (build src first; the default port is 8765)
set -euo pipefail
cd "$(dirname "$0")"
port=${1:-8765}
url=http://127.0.0.1:$port/downloads/game/installer_zipped_files.zip
dotnet build samp -nologo -v q
mkdir -p www/downloads/game
python3 -c 'import sys, zipfile; zipfile.ZipFile(sys.argv[1], "w").write(sys.argv[2], "GTA San Andreas/samp.exe")' \
  www/downloads/game/installer_zipped_files.zip samp/bin/Debug/net48/samp.exe
sed -i "s#<value>[^<]*installer_zipped_files.zip</value>#<value>$url</value>#" ../src/bin/Debug/net48/WinFormsApp2.exe.config
echo "serving $url"
exec python3 -m http.server "$port" --bind 127.0.0.1 --directory www
