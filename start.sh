#!/bin/sh
# Builds WallPaperExpert and starts it under Mono with the stand-ins of stubs/: the wallpaper server
# on the picture folder given (its sub-folders 1 ... 11 are the categories) and the xdg-open
# stand-in first on PATH. PORT sets the stand-in server's port (default 8765).
# Usage: ./start.sh [PICTURE_FOLDER]
set -e
cd "$(dirname "$0")"
dotnet build src -nologo -v q
port=${PORT:-8765}
python3 stubs/wallpaper_server.py "${1:-pictures}" "$port" >/dev/null 2>&1 &
server=$!
trap 'kill $server' EXIT
cd src/bin/Debug/net48
http_proxy=http://127.0.0.1:$port MONO_IOMAP=all PATH="$OLDPWD/stubs:$PATH" mono wallpaperexpert.exe
