#!/usr/bin/env bash
# Starts the program here: Mono on Xvfb (or the display that is set), with the stand-ins from
# stubs/ that README names: the forum server as http_proxy, the browser engine, and Explorer.
cd "$(dirname "$0")"
dotnet build src/VBForumWrapper.vbproj -v q -nologo || exit 1
dotnet build stubs/ForumServer/ForumServer.vbproj -v q -nologo || exit 1
dotnet build stubs/Explorer/Explorer.vbproj -v q -nologo || exit 1
# HKCR\http\shell, which every Windows has, in Mono's registry.
mkdir -p /etc/mono/registry/ClassesRoot/http/shell
mono stubs/ForumServer/bin/Debug/net48/ForumServer.exe 8080 &
trap 'kill $!' EXIT
sleep 1
export MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit http_proxy=http://127.0.0.1:8080
export PATH="$PWD/stubs/Explorer/bin/Debug/net48:$PATH"
run=(mono src/bin/Debug/net48/VBForumWrapper.exe "$@")
if [ -n "${DISPLAY:-}" ]; then "${run[@]}"; else xvfb-run -a -s "-screen 0 1024x768x24" "${run[@]}"; fi
