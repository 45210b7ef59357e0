#!/usr/bin/env bash
# Inicia PCU en esta máquina con los sustitutos de stubs/ (servidor de actualizaciones, juego y Steam).
# Uso: bash start.sh [juego|vacio]
#   juego (por defecto): carpeta con el juego en la versión 1.0.0; vacio: sin juego, para INSTALAR JUEGO.
#   PCU_VER=X.Y.Z: el servidor ofrece una compilación de PCU con esa versión (autoactualización).
set -e
raiz=$(cd "$(dirname "$0")" && pwd)
modo=${1:-juego}
base=${PCU_CARPETA:-/tmp/pcu-prueba}
puerto=${PCU_PUERTO:-8731}
rm -rf "$base"
mkdir -p "$base/juego" "$base/www/PCU"
dotnet build "$raiz/src" -o "$base/pcu" -nologo -v q
dotnet build "$raiz/stubs/servidor" -o "$base/servidor" -nologo -v q
dotnet build "$raiz/stubs/juego" -o "$base/lc" -nologo -v q

# Archivos del servidor: versiones, paquetes mayor y menor, y PCU.exe
cp "$raiz"/stubs/datos/PCU/*.txt "$base/www/PCU/"
cp -r "$raiz/stubs/datos/PC_major" "$base/major"
cp "$base/lc/Lethal Company.exe" "$base/major/"
(cd "$base/major" && python3 -m zipfile -c "$base/www/PCU/PC_major.zip" *)
(cd "$raiz/stubs/datos/PC_minor" && python3 -m zipfile -c "$base/www/PCU/PC_minor.zip" *)
if [ -n "$PCU_VER" ]; then
  printf '%s' "$PCU_VER" > "$base/www/PCU/PCU_ver.txt"
  dotnet build "$raiz/src" -p:Version="$PCU_VER" -p:IntermediateOutputPath="$base/obj_nuevo/" -o "$base/pcu_nuevo" -nologo -v q
  cp "$base/pcu_nuevo/PCU.exe" "$base/www/PCU/PCU.exe"
else
  cp "$base/pcu/PCU.exe" "$base/www/PCU/PCU.exe"
fi

# Carpeta del juego
cp -r "$base/pcu/." "$base/juego/"
if [ "$modo" = juego ]; then
  cp -r "$base/major/." "$base/juego/"
  printf '1.0.0' > "$base/juego/ver.txt"
  printf '[Resolution]\nScale = 2\n' > "$base/juego/BepInEx/config/HDLethalCompany.cfg"
fi

mono "$base/servidor/servidor.exe" "$puerto" "$base/www" "$base/confianza" > "$base/servidor.log" 2>&1 &
servidor=$!
# PCU confía en el certificado del servidor (almacén de Mono en XDG_CONFIG_HOME) cuando este ya escucha
until grep -q puerto "$base/servidor.log"; do kill -0 $servidor; sleep 0.2; done
cp "$(command -v sleep)" "$base/steam"
"$base/steam" infinity &
steam=$!
trap 'kill $servidor $steam 2>/dev/null' EXIT

cd "$base/juego"
export http_proxy=http://127.0.0.1:$puerto MONO_IOMAP=all XDG_CONFIG_HOME="$base/confianza"
mono "$base/juego/PCU.exe" || true
# Tras una autoactualización sigue el PCU.exe nuevo
while pgrep -f "$base/juego/PCU" > /dev/null; do sleep 1; done
