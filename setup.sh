#!/usr/bin/env bash
# Installs the Debian packages the build, the programs and the tests need (only those missing),
# and starts the services they use. Run as root; safe to run again.
set -euo pipefail
cd "$(dirname "$0")"

PKGS="mono-devel xvfb socat mariadb-server openssl gcc libsqlite3-0 cups printer-driver-cups-pdf"
missing=""
for p in $PKGS; do
  dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q "install ok installed" || missing="$missing $p"
done
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing
fi

# MariaDB for the C# PDV: table names case-insensitive (the code writes Configuracao/configuracao, P/p),
# the accounts its connection strings name (Util.GetConnectionString, Program.cs for Hangfire), database hangfire.
# An empty host (Conexao.Inicializar("") in Sincronizacao) reaches this machine's own address, so it listens there too.
cnf='[mysqld]\nlower_case_table_names = 1\nbind-address = 0.0.0.0\n'
if [ "$(cat /etc/mysql/mariadb.conf.d/60-pdv.cnf 2>/dev/null)" != "$(printf "$cnf")" ]; then
  printf "$cnf" > /etc/mysql/mariadb.conf.d/60-pdv.cnf
  service mariadb stop >/dev/null 2>&1 || true
fi
mysqladmin ping >/dev/null 2>&1 || service mariadb start >/dev/null
mysql <<'SQL'
ALTER USER root@localhost IDENTIFIED VIA unix_socket OR mysql_native_password USING PASSWORD('SENHA_AQUI');
CREATE USER IF NOT EXISTS root@'127.0.0.1' IDENTIFIED BY 'SENHA_AQUI';
GRANT ALL ON *.* TO root@'127.0.0.1' WITH GRANT OPTION;
CREATE DATABASE IF NOT EXISTS hangfire;
CREATE USER IF NOT EXISTS '<usuario>'@'localhost' IDENTIFIED BY '<senha>';
CREATE USER IF NOT EXISTS '<usuario>'@'127.0.0.1' IDENTIFIED BY '<senha>';
GRANT ALL ON hangfire.* TO '<usuario>'@'localhost';
GRANT ALL ON hangfire.* TO '<usuario>'@'127.0.0.1';
SQL
for ip in $(hostname -I); do
  case "$ip" in *:*) continue;; esac
  mysql -e "CREATE USER IF NOT EXISTS root@'$ip' IDENTIFIED BY 'SENHA_AQUI'; GRANT ALL ON *.* TO root@'$ip';
    CREATE USER IF NOT EXISTS '<usuario>'@'$ip' IDENTIFIED BY '<senha>'; GRANT ALL ON hangfire.* TO '<usuario>'@'$ip';"
done

# NFC-e signing certificate in Mono's CurrentUser\My store; its subject is Configuracao.NFCeCertificado
# (001_PDV/src/PDV/Scripts/0001_DadosIniciais.sql).
case "$(certmgr -list -c My 2>/dev/null)" in *"CN=EMPRESA TESTE LTDA:11222333000181"*) ;; *)
  d=$(mktemp -d)
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout "$d/nfce.key" -out "$d/nfce.crt" \
    -subj "/C=BR/O=EMPRESA TESTE LTDA/CN=EMPRESA TESTE LTDA:11222333000181" 2>/dev/null
  openssl pkcs12 -export -in "$d/nfce.crt" -inkey "$d/nfce.key" -out "$d/nfce.pfx" -passout pass:1234 \
    -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
  certmgr -add -c My "$d/nfce.crt" >/dev/null
  certmgr -importKey -c -p 1234 My "$d/nfce.pfx" >/dev/null
  rm -rf "$d";;
esac
# Util.RetornarNumeroSerieCertificado opens the store as "MY"; Mono's store folders are case-sensitive.
s="${XDG_CONFIG_HOME:-$HOME/.config}/.mono/certs"
[ -e "$s/MY" ] || ln -s My "$s/MY"

# Printer "PDF" (cups-pdf, files in ~/PDF) as the default: the reports and the NFC-e DANFE print there.
lpstat -r 2>/dev/null | grep -q "is running" || { cupsd; sleep 1; }
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF

# Mail: the host Email.EnviaEmail names is this machine, where stubs/Smtp listens (port 587, STARTTLS with a
# self-signed certificate for that name in /etc/pdv-smtp, which Mono trusts through cert-sync).
grep -q "smtplw.com.br" /etc/hosts || echo "127.0.0.1 smtplw.com.br" >> /etc/hosts
c=/etc/pdv-smtp
if [ ! -f "$c/smtp.pfx" ]; then
  mkdir -p "$c"
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout "$c/smtp.key" -out "$c/smtp.crt" \
    -subj "/CN=smtplw.com.br" -addext "subjectAltName=DNS:smtplw.com.br" 2>/dev/null
  openssl pkcs12 -export -in "$c/smtp.crt" -inkey "$c/smtp.key" -out "$c/smtp.pfx" -passout pass: \
    -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1
  cert-sync "$c/smtp.crt" >/dev/null
fi
certmgr -list -c -m Trust 2>/dev/null | grep -q "smtplw.com.br" || cert-sync "$c/smtp.crt" >/dev/null
