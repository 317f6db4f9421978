#!/usr/bin/env bash
# Builds everything, starts the stand-in newsroom FTP server from stubs/ on 127.0.0.1:21 (user
# editor, password secret, serving ./newsroom with the folder ARCHIVE in it), then the program
# under Mono. Without a DISPLAY the program gets a virtual one from xvfb-run.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Galritra.slnx -nologo -v q

folder="${NEWSROOM_FOLDER:-$PWD/newsroom}"
mkdir -p "$folder/ARCHIVE"
mono stubs/NewsroomFtpServer/bin/Debug/net48/NewsroomFtpServer.exe "$folder" editor secret &
server=$!
trap 'kill $server' EXIT

export MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then
  mono src/bin/Debug/net48/Galritra.exe
else
  xvfb-run -a mono src/bin/Debug/net48/Galritra.exe
fi
