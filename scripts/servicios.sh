# Sourced by tests/run.sh and example/run.sh from the repository's root: builds everything, starts
# MariaDB on 127.0.0.1 with a fresh modfiscal database (modEntities/schema.sql), makes the company's
# test certificate and starts the ARCA stand-in (stubs/arca) on 127.0.0.1:18080 until the caller exits.
set -e
export MONO_IOMAP=all
# One run at a time on this machine: the database and the stand-in's port are shared.
exec 9>/tmp/modfiscal-tests.lock
flock 9

if ! mysqladmin ping --silent 2>/dev/null; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld 2>/dev/null || true
  [ -d /var/lib/mysql/mysql ] || mysql_install_db --user=mysql >/dev/null
  (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 9>&- &)
  for i in $(seq 60); do mysqladmin ping --silent 2>/dev/null && break; sleep 1; done
fi
mysql -uroot <<'SQL'
DROP DATABASE IF EXISTS modfiscal;
CREATE DATABASE modfiscal CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'modfiscal'@'127.0.0.1' IDENTIFIED BY 'modfiscal';
CREATE USER IF NOT EXISTS 'modfiscal'@'localhost' IDENTIFIED BY 'modfiscal';
GRANT ALL ON modfiscal.* TO 'modfiscal'@'127.0.0.1';
GRANT ALL ON modfiscal.* TO 'modfiscal'@'localhost';
SQL
[ -f modEntities/schema.sql ] && mysql -uroot modfiscal < modEntities/schema.sql

dotnet build modFiscal.sln -v q -nologo

# The company's test certificate for the WSAA login (no password), as a file (MODFISCAL_CERT_DIR).
export MODFISCAL_CERT_DIR="${TMPDIR:-/tmp}/modfiscal-cert"
mkdir -p "$MODFISCAL_CERT_DIR" "$HOME/Desktop"
openssl req -x509 -newkey rsa:2048 -nodes -days 30 -subj "/CN=modfiscal/serialNumber=CUIT 20123456786" \
  -keyout "$MODFISCAL_CERT_DIR/cert.key" -out "$MODFISCAL_CERT_DIR/cert.crt" 2>/dev/null
openssl pkcs12 -export -in "$MODFISCAL_CERT_DIR/cert.crt" -inkey "$MODFISCAL_CERT_DIR/cert.key" -passout pass: \
  -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 -out "$MODFISCAL_CERT_DIR/cert.p12"
# The same certificate kept under the password "clave-1" (WsmtxcaTests).
openssl pkcs12 -export -in "$MODFISCAL_CERT_DIR/cert.crt" -inkey "$MODFISCAL_CERT_DIR/cert.key" -passout pass:clave-1 \
  -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 -out "$MODFISCAL_CERT_DIR/cert-clave.p12"

mono stubs/arca/bin/Debug/net48/arca.exe 18080 > /tmp/arca-stub.log 2>&1 &
ARCA=$!
trap 'kill $ARCA 2>/dev/null' EXIT

