#!/bin/sh
# Windows のレジストリの代替: Mono のレジストリ（ファイル: HKLM と HKCR は ${MONO_REGISTRY_PATH:-/etc/mono/registry}、
# HKCU は ~/.mono/registry）に、このマシンで動かすときにコードが読む値を書く。値は stubs/ の代替プログラムを指す。
# テストと起動の前に実行する（何度実行してもよい）。
#   HKLM SOFTWARE\Clients\StartMenuInternet\StubBrowser         既定値 = StubBrowser（ブラウザ名）
#        ...\StubBrowser\shell\open\command                      既定値 = "<stubs/bin>/StubBrowser.exe"   (001/005 MDZ88888)
#   HKCU Software\Microsoft\Windows\Shell\Associations\UrlAssociations\HTTP\UserChoice
#                                                                ProgId = xdg-open（既定のブラウザは xdg-open が開く）
#   HKLM SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe
#                                                                Path = <stubs/bin>/（exe名をそのまま後ろに付けて使う）(004 ManualDao)
#   HKCR Installer\Products\E39C6E845FA91704699D0FAD0ABCC06D    Version = Kaigo_D のバージョン   (002 SupportDao)
#   HKCR Installer\Products\0CFB22F5A5550D54297E0B29F22AFDBC    Version = Kaigo_L のバージョン
# バージョンは インストーラが書く形（主<<24 | 副<<16 | ビルド）。Kaigo_D はこのビルドのバージョン(1.0.0)、
# Kaigo_L はこのリポジトリに無いソフトなので仮の値。環境変数 KAIGO_D_VERSION、KAIGO_L_VERSION で変えられる。
set -eu
stubs="$(cd "$(dirname "$0")" && pwd)"
machine="${MONO_REGISTRY_PATH:-/etc/mono/registry}"
user="$HOME/.mono/registry"

xml() {
    printf '%s' "$1" | sed -e 's/&/\&amp;/g' -e 's/</\&lt;/g' -e 's/>/\&gt;/g' -e 's/"/\&quot;/g'
}

# key 保存先 キー 名前 型 値 [名前 型 値]...（Mono はキーを小文字のフォルダ、値を values.xml に持つ）
key() {
    dir="$1/$(printf '%s' "$2" | tr '\\' '/' | tr 'A-Z' 'a-z')"
    shift 2
    mkdir -p "$dir"
    {
        echo "<values>"
        while [ $# -gt 0 ]; do
            printf '<value name="%s"\ntype="%s">%s</value>\n' "$(xml "$1")" "$2" "$(xml "$3")"
            shift 3
        done
        echo "</values>"
    } > "$dir/values.xml"
}

packed() {
    echo "$1" | awk -F. '{ print $1 * 16777216 + $2 * 65536 + $3 }'
}

key "$machine/LocalMachine" 'SOFTWARE\Clients\StartMenuInternet\StubBrowser' '' string 'StubBrowser'
key "$machine/LocalMachine" 'SOFTWARE\Clients\StartMenuInternet\StubBrowser\shell\open\command' '' string "\"$stubs/bin/StubBrowser.exe\""
key "$user/CurrentUser" 'Software\Microsoft\Windows\Shell\Associations\UrlAssociations\HTTP\UserChoice' 'ProgId' string 'xdg-open'
key "$machine/LocalMachine" 'SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe' 'Path' string "$stubs/bin/"
key "$machine/ClassesRoot" 'Installer\Products\E39C6E845FA91704699D0FAD0ABCC06D' 'Version' int "$(packed "${KAIGO_D_VERSION:-1.0.0}")"
key "$machine/ClassesRoot" 'Installer\Products\0CFB22F5A5550D54297E0B29F22AFDBC' 'Version' int "$(packed "${KAIGO_L_VERSION:-1.0.0}")"
