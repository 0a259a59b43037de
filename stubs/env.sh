# Sourced before a run or a test: builds the stand-in for user32.dll and kernel32.dll (user32.c)
# where Mono looks for them, and points the program at the other stand-ins in this folder.
stubs=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$stubs/bin"
gcc -shared -fPIC -Wall -o "$stubs/bin/libuser32.so" "$stubs/user32.c" -lX11 -lXext
ln -sf libuser32.so "$stubs/bin/libuser32.dll.so"
ln -sf libuser32.so "$stubs/bin/libkernel32.dll.so"
export LD_LIBRARY_PATH="$stubs/bin" DISPLAY="${DISPLAY:-:99}"
export FONTCONFIG_FILE="$stubs/fonts.conf"
