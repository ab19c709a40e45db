# Sourced by test.sh and start.sh: installs what a new machine lacks and runs a throwaway
# PostgreSQL cluster on 127.0.0.1 (the server refuses root, so it runs as the postgres user).

need_mono() {
  command -v mono >/dev/null || { apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete; }
}

pg_bin() { ls -d /usr/lib/postgresql/*/bin 2>/dev/null | sort -V | tail -n 1; }

as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

# pg_up PORT: new cluster listening on 127.0.0.1:PORT with src/schema.sql loaded.
pg_up() {
  [ -n "$(pg_bin)" ] || { apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y postgresql; }
  PGTMP=$(mktemp -d /tmp/obrefen-pg.XXXXXX)
  [ "$(id -u)" = 0 ] && chown postgres "$PGTMP"
  as_postgres "$(pg_bin)/initdb" -D "$PGTMP/data" -U postgres -A trust >/dev/null
  as_postgres "$(pg_bin)/pg_ctl" -D "$PGTMP/data" -l "$PGTMP/log" -w -o "-p $1 -k $PGTMP -c listen_addresses=127.0.0.1" start >/dev/null
  psql -h 127.0.0.1 -p "$1" -U postgres -q -v ON_ERROR_STOP=1 -f src/schema.sql
}

pg_down() {
  as_postgres "$(pg_bin)/pg_ctl" -D "$PGTMP/data" -m fast stop >/dev/null
  rm -rf "$PGTMP"
}
