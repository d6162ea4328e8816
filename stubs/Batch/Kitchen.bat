#!/usr/bin/env bash
# Stand-in for Kitchen.bat, the command-line job runner of the data-integration tool that
# 007_part's Kitchen button (InstallerForm.RunKitchen) starts; that tool is not on this machine.
# It reads the arguments the window passes (/file:"job" -rep="a/b/;c/d/;password" /silent /norep
# folder), reports each on standard output, and fails on standard error when the job is missing.
# Place it (or a link to it) where the config's [fod] pdi_path points; it must stay executable.
job=""
for arg in "$@"; do
  case "$arg" in
    /file:*) job=${arg#/file:}; echo "Kitchen: job '$job'" ;;
    -rep=*)
      IFS=';' read -r -a reps <<< "${arg#-rep=}"
      for rep in "${reps[@]}"; do
        IFS='/' read -r from to _ <<< "$rep"
        if [[ $rep == */* ]]; then echo "Kitchen: replace '$from' by '$to'"
        else echo "Kitchen: password given (${#rep} characters)"; fi
      done ;;
    /silent|/norep) echo "Kitchen: option ${arg#/}" ;;
    *) echo "Kitchen: argument '$arg'" ;;
  esac
done
path=${job//\\//}
if [[ -z $job || ! -e $path ]]; then
  echo "Kitchen: job '$job' not found" >&2
  exit 1
fi
echo "Kitchen: job '$job' read, done"
