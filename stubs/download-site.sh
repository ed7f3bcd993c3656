#!/usr/bin/env bash
# STAND-IN: the download site, a server that can't be had here. Copies stubs/site to DIR, builds
# its zips there (each flat, with blank placeholders of the installers and small update files)
# and serves DIR on 127.0.0.1:PORT with python3's http.server until it is stopped.
# Usage: bash stubs/download-site.sh DIR PORT
set -e
dir=$1; port=$2
mkdir -p "$dir"
cp -r "$(dirname "$0")/site/." "$dir/"
cd "$dir/software"
python3 - <<'PY'
import zipfile
zips = {"SLC-Install-2020.zip": {"Setup.exe": ""},
        "SLS-Install-2020.zip": {"Setup.exe": ""},
        "SQLServer-2019.zip": {"SQLEXPR_x64_ENU.exe": ""},
        "SLUpdate-2651.zip": {"Update2651.txt": "Update 2651\n"},
        "SLUpdate-2652.zip": {"Update2652.txt": "Update 2652\n"}}
for name, files in zips.items():
    with zipfile.ZipFile(name, "w") as z:
        for entry, text in files.items():
            z.writestr(entry, text)
PY
exec python3 -m http.server "$port" --bind 127.0.0.1 --directory "$dir"
