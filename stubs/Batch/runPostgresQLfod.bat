#!/usr/bin/env bash
# Stand-in for runPostgresQLfod.bat, the batch that 007_part's InstallerForm.StartProcess starts
# from <folder of the PostgreSQL DLL>\tf\FODs to run a flow of the fod tool against PostgreSQL;
# that tool is not on this machine. Arguments as the window builds them:
#   /C host fod-folder flows-folder\ flow         (Step1-4, RunAll, the two flow buttons)
#   /C host fod-folder flow_manager command ...   (Sicherheitskopie: a psql call)
# Host, port and password come from FOD_POSTGRESQL_HOST, FOD_POSTGRESQL_PORT and
# POSTGRESQL80DBPASSWORD (user: PGUSER, else postgres). A psql command is run as given ('\' read
# as '/'); for a flow it reports the flow and the FOD_ variables, asks the server for its
# database, and stops on standard error where the fod tool would have to run. Mono splits the
# arguments taking '\' as an escape, so the flows folder and the flow arrive as one word
# ("...tfFODsinit_database"): the flow is what follows the last "FODs".
export PGHOST=$FOD_POSTGRESQL_HOST PGPORT=$FOD_POSTGRESQL_PORT PGPASSWORD=$POSTGRESQL80DBPASSWORD
export PGUSER=${PGUSER:-postgres}
[[ $1 == /C ]] && shift
[[ -n $FOD_POSTGRESQL_HOST && $1 == "$FOD_POSTGRESQL_HOST" ]] && shift
fod=$1; shift
echo "runPostgresQLfod: host '$PGHOST' port '$PGPORT' fod '$fod'"
if [[ $1 == flow_manager && $# -gt 1 ]]; then
  shift
  args=()
  for arg in "$@"; do args+=("${arg//\\//}"); done
  echo "runPostgresQLfod: ${args[*]}"
  if [[ ${args[0]} == psql ]]; then "${args[@]}"; exit $?; fi
  echo "runPostgresQLfod: '${args[0]}' is not a PostgreSQL call" >&2
  exit 2
fi
flow=$(sed 's#.*FODs[/\\ ]*##' <<< "$*")
echo "runPostgresQLfod: flow '$flow'"
env | grep '^FOD_' | sort | sed 's/^/runPostgresQLfod: /'
psql -d postgres -At -c "select 'connected to ' || current_database()" || exit $?
echo "runPostgresQLfod: fod tool '$fod' not on this machine, flow '$flow' not run" >&2
exit 3
