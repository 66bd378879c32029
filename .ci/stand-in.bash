# Sourced by the .ci/start scripts that run a stand-in server (stubs/NAME) under Mono, from the
# repository's top folder.

# build_stand_in NAME DIR: builds stubs/NAME into DIR, a folder of its own, so that later builds
# of the solution leave the running program alone.
build_stand_in() {
  rm -rf "$2"
  dotnet build "stubs/$1/$1.csproj" -nologo -v q -o "$2"
}

# start_stand_in EXE PORT LOG [ARG...]: starts EXE with the port and the arguments given, apart
# from this shell and with its output in LOG, and waits until it answers on 127.0.0.1:PORT; if
# it does not within a minute, shows LOG and fails.
start_stand_in() {
  local exe=$1 port=$2 log=$3
  shift 3
  (setsid mono "$exe" "$port" "$@" >"$log" 2>&1 &)
  for i in $(seq 1 60); do
    (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && return 0
    sleep 1
  done
  cat "$log" >&2
  echo "$exe did not start" >&2
  return 1
}
