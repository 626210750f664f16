#!/bin/sh
# Registers the Google Earth stand-in (GoogleEarth.exe beside this script's build) as the desktop
# opener's (xdg-open's) handler for .kml files, for the user who runs it.
set -e
dir=$(cd "$(dirname "$0")" && pwd)
apps="${XDG_DATA_HOME:-$HOME/.local/share}/applications"
mkdir -p "$apps"
cat > "$apps/googleearth-standin.desktop" <<DESKTOP
[Desktop Entry]
Type=Application
Name=Google Earth stand-in
Exec=mono $dir/bin/Debug/net48/GoogleEarth.exe %f
MimeType=application/vnd.google-earth.kml+xml;
NoDisplay=true
DESKTOP
xdg-mime default googleearth-standin.desktop application/vnd.google-earth.kml+xml
