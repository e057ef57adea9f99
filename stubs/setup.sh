# Installs and builds the stand-ins that WeldeRix runs with here. Sourced (". stubs/setup.sh"), it
# also points Mono at the printer stand-in: LD_LIBRARY_PATH for libcups.so.2, MONO_CONFIG for the
# one gdiplus call it takes over.
stubs="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
[ -d "$stubs/firebase-server/node_modules" ] || (cd "$stubs/firebase-server" && npm ci --no-audit --no-fund --loglevel=error)
gcc -shared -fPIC -O2 -o "$stubs/libcups/libcups.so.2" "$stubs/libcups/cups.c"
gcc -shared -fPIC -O2 -o "$stubs/libcups/libgdiplus-print.so" "$stubs/libcups/gdiplus-print.c" -ldl -l:libcairo.so.2
# Mono's own configuration with GdipDrawString sent to the printer stand-in; later entries win, so
# it stands before Mono's gdiplus mapping.
awk '/<dllmap dll="gdiplus" target/ && !done {
       print "\t<dllmap dll=\"gdiplus\" os=\"!windows\">"
       print "\t\t<dllentry dll=\"libgdiplus-print.so\" name=\"GdipDrawString\" target=\"GdipDrawString\"/>"
       print "\t</dllmap>"; done = 1 }
     { print }' /etc/mono/config > "$stubs/libcups/mono-config"
export LD_LIBRARY_PATH="$stubs/libcups${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export MONO_CONFIG="$stubs/libcups/mono-config"

# Starts the database stand-in, seeded, on 127.0.0.1:$1 and points the program at it.
start_database() {
    "$stubs/firebase-server/node_modules/.bin/firebase-server" -e -a 127.0.0.1 -p "$1" -f "$stubs/firebase-server/seed.json" > /dev/null &
    database=$!
    export FIREBASE_DATABASE_EMULATOR_HOST="127.0.0.1:$1"
    for _ in $(seq 100); do (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.2; done
    echo "the database stand-in did not start" >&2; return 1
}
