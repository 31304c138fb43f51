#!/bin/sh
# Sets up the stand-in for Excel (run as root): makes Excel.Application known in Mono's
# HKEY_CLASSES_ROOT (a folder under MONO_REGISTRY_PATH, default /etc/mono/registry, which
# IsExcelInstalled reads) and puts this folder's xdg-open first on PATH as /usr/local/bin/xdg-open,
# so the workbook BIStore opens is handed to it. Undo with uninstall.sh.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
mkdir -p "${MONO_REGISTRY_PATH:-/etc/mono/registry}/ClassesRoot/excel.application"
if [ -e /usr/local/bin/xdg-open ] && [ "$(readlink -f /usr/local/bin/xdg-open)" != "$here/xdg-open" ]; then
  echo "/usr/local/bin/xdg-open exists and is not the Excel stand-in; left as it is" >&2; exit 1
fi
ln -sf "$here/xdg-open" /usr/local/bin/xdg-open
echo "Excel stand-in installed; opened files are logged to ${EXCEL_STANDIN_LOG:-$here/opened.log}"
