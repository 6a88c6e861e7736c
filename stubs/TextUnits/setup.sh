# Stand-in fix for Mono's libgdiplus 6.1, sourced by start/run.sh: builds textunits.c and points Mono
# (MONO_CONFIG) at a copy of its configuration that sends GdipDrawString through it.
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$here/obj"
gcc -shared -fPIC -O2 -o "$here/obj/libtextunits.so" "$here/textunits.c" -ldl
sed "s|^\(\s*<dllmap dll=\"gdiplus\" target=\"libgdiplus.so.0\".*\)$|<dllmap dll=\"gdiplus\"><dllentry dll=\"$here/obj/libtextunits.so\" name=\"GdipDrawString\" target=\"GdipDrawString\"/></dllmap>\n\1|" /etc/mono/config > "$here/obj/mono-config"
export MONO_CONFIG="$here/obj/mono-config"
