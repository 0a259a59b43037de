# Sourced before a run or a test (. stubs/env.sh): builds the stand-in for user32.dll and kernel32.dll
# (user32.c) where Mono finds it, starts an X display (Xvfb) and the update server stand-in (server/)
# unless they run, and points the program at the stand-ins in this folder.
stubs=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$stubs/bin" "$stubs/server/www"
gcc -shared -fPIC -Wall -o "$stubs/bin/libuser32.so" "$stubs/user32.c" -lX11 -lXext
ln -sf libuser32.so "$stubs/bin/libuser32.dll.so"
ln -sf libuser32.so "$stubs/bin/libkernel32.dll.so"
export LD_LIBRARY_PATH="$stubs/bin" FONTCONFIG_FILE="$stubs/fonts.conf" DISPLAY="${DISPLAY:-:99}"
export http_proxy=http://127.0.0.1:8079 no_proxy=api.nuget.org BROWSER="$stubs/browser"
if ! xdpyinfo >/dev/null 2>&1; then
    Xvfb "$DISPLAY" -screen 0 1024x768x24 >/dev/null 2>&1 &
    for i in 1 2 3 4 5 6 7 8 9 10; do sleep 0.5; xdpyinfo >/dev/null 2>&1 && break; done
fi
kill -0 "$(cat "$stubs/server/nginx.pid" 2>/dev/null)" 2>/dev/null || nginx -p "$stubs/server" -c nginx.conf
