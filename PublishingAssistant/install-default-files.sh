#!/bin/sh
# The installer's part for the program's own data files: copies the default files (a job's first changes
# files; defaultShellInDesign.txt marks them installed) and the default stylesheet into the projects folder,
# where the program reads them: <folder>/_PA_DefaultFiles/PublishingAssistant70 and
# <folder>/_PA_StylesAndTemplates/PublishingAssistant70 (a stylesheet already there is kept).
# Usage: install-default-files.sh [projects folder]   (default: the sample projects of stubs/ParatextData)
set -e
here=$(cd "$(dirname "$0")" && pwd)
folder=$(cd "${1:-$here/../stubs/ParatextData/SampleProjects}" && pwd)
mkdir -p "$folder/_PA_DefaultFiles/PublishingAssistant70" "$folder/_PA_StylesAndTemplates/PublishingAssistant70"
cp "$here"/DefaultFiles/* "$folder/_PA_DefaultFiles/PublishingAssistant70/"
cp -n "$here"/StylesAndTemplates/* "$folder/_PA_StylesAndTemplates/PublishingAssistant70/"
echo "Publishing Assistant's default files installed in $folder"
