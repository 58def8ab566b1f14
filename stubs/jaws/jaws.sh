#!/bin/sh
# Stand-in do JAWS: monta "/Freedom Scientific/Jaws/VERSAO/" com jfw.exe (o programa de jfw.c,
# que o build compila em stubs/bin/) e os arquivos de idioma jfw.IDIOMA, liga "jaws" a "Jaws"
# e inicia jfw.exe, que fica em execução até ser morto.
# Uso: jaws.sh VERSAO [IDIOMA...]   (ex.: jaws.sh 2020 ptb). Imprime o PID do jfw.exe.
set -e
versao=$1; shift
pasta="/Freedom Scientific/Jaws/$versao"
mkdir -p "$pasta"
rm -f "$pasta/jfw.exe"
cp "$(dirname "$0")/../bin/jfw.exe" "$pasta/jfw.exe"
for idioma in "$@"; do touch "$pasta/jfw.$idioma"; done
[ -e "/Freedom Scientific/jaws" ] || ln -s Jaws "/Freedom Scientific/jaws"
"$pasta/jfw.exe" >/dev/null 2>&1 &
echo $!
