; Compiler directives. Main fills in the project's file name, its full path, the desktop output
; path without extension and the flag list, and writes the script beside kit\. The EXE unpacks the
; kit and the project into a temporary folder and starts Bingo.exe on them.
Unicode true
Name "$$$"
OutFile "###.exe"
Icon "kit\ProjectIcon.ico"
SilentInstall silent
RequestExecutionLevel user

Section
  InitPluginsDir
  SetOutPath "$PLUGINSDIR"
  File "kit\Bingo.exe"
  File "kit\runtime.image"
  File "kit\Mpeg3Plugin.dll"
  File "kit\ScratchPlugin.dll"
  File "kit\UnicodePlugin.dll"
  File "kit\WeDoPlugin.dll"
  File "/oname=$$$" "@@@"
  ExecWait '"$PLUGINSDIR\Bingo.exe" "$PLUGINSDIR\runtime.image" "$PLUGINSDIR\$$$"%%%'
SectionEnd
