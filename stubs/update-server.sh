#!/usr/bin/env bash
# Stand-in for the maker's update server, which can't be had here: serves a folder over HTTP on
# 127.0.0.1 (python3's http.server does the work). The folder holds Releases.xml and one folder
# for each ReleaseID with its files.
# Usage: stubs/update-server.sh FOLDER [PORT]   (PORT 8081 is what UpdateURL in src/App.config names)
exec python3 -m http.server --bind 127.0.0.1 --directory "${1:?the folder to serve}" "${2:-8081}"
