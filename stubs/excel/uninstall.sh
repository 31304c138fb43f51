#!/bin/sh
# Takes the stand-in for Excel away again: removes Excel.Application from Mono's HKEY_CLASSES_ROOT
# and the /usr/local/bin/xdg-open link when it points at this folder's stand-in.
here="$(cd "$(dirname "$0")" && pwd)"
rm -rf "${MONO_REGISTRY_PATH:-/etc/mono/registry}/ClassesRoot/excel.application"
if [ "$(readlink -f /usr/local/bin/xdg-open)" = "$here/xdg-open" ]; then rm -f /usr/local/bin/xdg-open; fi
echo "Excel stand-in removed"
