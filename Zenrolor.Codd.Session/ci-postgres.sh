# Sourced by .ci/run: brings up PostgreSQL 15 on loopback, makes a test role and database,
# and exports ZENROLOR_TEST_PG for the tests and the example. Safe to source again.
if ! command -v pg_ctlcluster >/dev/null || ! command -v psql >/dev/null; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq postgresql >/dev/null
fi
if [ -z "$(pg_lsclusters -h)" ]; then
    pg_createcluster 15 main >/dev/null
fi
if [ "$(pg_lsclusters -h | awk '$1=="15" && $2=="main" {print $4}')" = down ]; then
    pg_ctlcluster 15 main start
fi
for _i in $(seq 30); do runuser -u postgres -- pg_isready -q -p 5432 && break; sleep 1; done
runuser -u postgres -- psql -qw -p 5432 -v ON_ERROR_STOP=1 >/dev/null <<'SQL'
SELECT 'CREATE ROLE zenrolor LOGIN PASSWORD ''zenrolor''' WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'zenrolor')\gexec
SELECT 'CREATE DATABASE zenrolor_test OWNER zenrolor' WHERE NOT EXISTS (SELECT FROM pg_database WHERE datname = 'zenrolor_test')\gexec
SQL
export ZENROLOR_TEST_PG="Host=127.0.0.1;Port=5432;Database=zenrolor_test;Username=zenrolor;Password=zenrolor"
