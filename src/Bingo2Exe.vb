''' <summary>
''' Checks that the kit files sit beside the executable, works out which project to compile and
''' which output flags to use, then fills a script template from the resources and runs MAKENSIS.EXE
''' on it to build an executable on the desktop. Main runs once, start to finish; a missing kit item
''' shows a message and ends it. After the kit checks, each stage adds entries to a step list, and
''' any exception shows that list in errordialog. workingdlg shows progress while the compiler runs
''' and then shows the result.
''' </summary>
Module Bingo2Exe
    Public Done As Boolean = False
    Public Projpath As String = ""
    ''' <summary>
    ''' Three characters, each "1" turning on one flag in order: fullscreen, hidecontrol,
    ''' showsource; a shorter string turns none on.
    ''' </summary>
    Public Options As String = "000"

    Sub Main()
        ' The temporary script, and possibly MAKENSIS.EXE and the icon, are written into this
        ' directory, so a read-only one stops everything before any work.
        Dim df As New System.IO.DirectoryInfo(Application.StartupPath)
        If df.Attributes.HasFlag(IO.FileAttributes.ReadOnly) Then
            MsgBox("The compiler's directory is read only. Process aborted.", MsgBoxStyle.Critical, "Error")
            Return
        End If
        If Not System.IO.Directory.Exists(Application.StartupPath & "\Stubs") Then
            MsgBox("Missing directory: Stubs. Process aborted." & vbCrLf & _
                   "Try redownloading Bingo2Exe or asking for help.", MsgBoxStyle.Critical, "Error")
            Return
        End If
        If Not System.IO.Directory.Exists(Application.StartupPath & "\kit") Then
            MsgBox("Missing directory: kit. Process aborted." & vbCrLf & _
                   "Try redownloading Bingo2Exe or asking for help.", MsgBoxStyle.Critical, "Error")
            Return
        End If
        If Not System.IO.File.Exists(Application.StartupPath & "\kit\Bingo.exe") Then
            MsgBox("Missing kit file: kit\Bingo.exe. Process aborted." & vbCrLf & _
                   "Try redownloading Bingo2Exe or asking for help.", MsgBoxStyle.Critical, "Error")
            Return
        End If
        If Not System.IO.File.Exists(Application.StartupPath & "\kit\runtime.image") Then
            MsgBox("Missing kit file: kit\runtime.image. Process aborted." & vbCrLf & _
                   "Try redownloading Bingo2Exe or asking for help.", MsgBoxStyle.Critical, "Error")
            Return
        End If
        Dim RequiredPlugins() As String = {"kit\Mpeg3Plugin.dll", "kit\ScratchPlugin.dll", "kit\UnicodePlugin.dll", "kit\WeDoPlugin.dll"}
        For Each plugin As String In RequiredPlugins
            If Not System.IO.File.Exists(Application.StartupPath & "\" & plugin) Then
                MsgBox("Missing plugin file: " & plugin & ". Process aborted." & vbCrLf & _
                       "Try redownloading Bingo2Exe or asking for help.", MsgBoxStyle.Critical, "Error")
                Return
            End If
        Next
        ' Only a missing icon is written from the embedded resource; an existing one is kept.
        If Not System.IO.File.Exists(Application.StartupPath & "\kit\ProjectIcon.ico") Then
            System.IO.File.WriteAllBytes(Application.StartupPath & "\kit\ProjectIcon.ico", My.Resources.ProjectIcon)
        End If
        ' Shown only if an exception reaches the Catch, so the last "..." entry without a
        ' following "Done" marks the stage that failed.
        Dim steplist As New List(Of String)
        Try
            steplist.Add("Checking command line options...")
            ' Text before "/options" is the path and the rest is the flag string; for
            ' C:\p\game.bingo /options101, Projpath is "C:\p\game.bingo " before trimming and
            ' Options is "101".
            If Command.Contains("/options") Then
                Projpath = Command.Substring(0, Command.IndexOf("/options"))
                Options = Command.Substring(Command.IndexOf("/options") + 8)
            Else
                Projpath = Command
            End If
            ' A path given in quotes, as a drag-and-drop launch gives it, is taken without them.
            Projpath = Projpath.Trim().Trim(""""c)
            ' An empty command line or a path to no existing file leads to the file dialog;
            ' cancelling ends Main with no message.
            If Not System.IO.File.Exists(Projpath) Then
                steplist.Add("Prompting user for path of project...")
                Dim ProjectDialog As New OpenFileDialog()
                ProjectDialog.Title = "Please select a Bingo project to compile!"
                ProjectDialog.Filter = "Bingo Project|*.bingo|Scratch Project|*.sb"
                If ProjectDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Return
                End If
                Projpath = ProjectDialog.FileName
            End If
            steplist.Add("Done")
            steplist.Add("Parsing options...")
            Dim relpath As String = System.IO.Path.GetFileName(Projpath)
            ' No extension is added, so C:\p\game.bingo gives the desktop folder plus "\game".
            Dim outpath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\" & System.IO.Path.GetFileNameWithoutExtension(Projpath)
            Dim outoptions As String = ""
            ' With Options "101" this yields ' "fullscreen" "showsource"', each flag preceded by a
            ' space.
            If Options.Length >= 3 Then
                If Options(0) = "1" Then
                    outoptions = outoptions & " ""fullscreen"""
                End If
                If Options(1) = "1" Then
                    outoptions = outoptions & " ""hidecontrol"""
                End If
                If Options(2) = "1" Then
                    outoptions = outoptions & " ""showsource"""
                End If
            End If
            steplist.Add("Done")
            steplist.Add("Writing compiler directives...")
            Dim outinf As String = My.Resources.compiler
            ' The four markers take, in turn, the file name, the full project path, the
            ' extensionless output path and the flag string.
            outinf = outinf.Replace("$$$", relpath).Replace("@@@", Projpath).Replace("###", outpath).Replace("%%%", outoptions)
            Dim tsi As Integer = 0
            ' Picks the lowest unused index, so with tmpscript0.nsi and tmpscript1.nsi present the
            ' script is tmpscript2.nsi; the same tsi is used to launch and to delete it.
            While System.IO.File.Exists(Application.StartupPath & "\tmpscript" & tsi & ".nsi")
                tsi = tsi + 1
            End While
            System.IO.File.WriteAllText(Application.StartupPath & "\tmpscript" & tsi & ".nsi", outinf)
            steplist.Add("Done")
            steplist.Add("Checking for compiler program...")
            If Not System.IO.File.Exists(Application.StartupPath & "\MAKENSIS.EXE") Then
                steplist.Add(" (compiler not found. no worries, writing it myself)")
                System.IO.File.WriteAllBytes(Application.StartupPath & "\MAKENSIS.EXE", My.Resources.MAKENSIS)
            End If
            steplist.Add("Done")
            steplist.Add("Launching compiler process...")
            ' The script path is quoted so a startup directory containing spaces reaches the
            ' compiler as one argument.
            Dim CompilerProc As Process = Process.Start(Application.StartupPath & "\MAKENSIS.EXE", "/v2 """ & Application.StartupPath & "\tmpscript" & tsi & ".nsi""")
            steplist.Add("Done")
            steplist.Add("Updating my UI...")
            ' Shown modeless and without buttons, because Main still has to wait for the compiler.
            workingdlg.L.Text = "Bingo2EXE is compiling the project " & relpath & " into an EXE." & vbCrLf & _
                                "This may take a few moments, please be patient..."
            workingdlg.okB.Hide()
            workingdlg.openB.Hide()
            workingdlg.Show()
            workingdlg.Refresh()
            steplist.Add("Done")
            steplist.Add("Waiting for compiler to return success...")

            ' Polls until the compiler exits, keeping Main here so ExitCode can be read below.
            While Not CompilerProc.HasExited

            End While
            ' A non-zero exit code becomes an exception so it is reported through the step log.
            If CompilerProc.ExitCode <> 0 Then
                Throw New Exception("The compiler returned error code " & CompilerProc.ExitCode & ".")
            End If
            steplist.Add("Done")
            steplist.Add("Cleaning up...")
            System.IO.File.Delete(Application.StartupPath & "\tmpscript" & tsi & ".nsi")

            workingdlg.Close()
            steplist.Add("Done")
            steplist.Add("Displaying success dialog...")
            ' The closed dialog is reused: its text is replaced and its buttons shown again before
            ' it opens modally as the final message.
            workingdlg.L.Text = "Success! Check your desktop for " & System.IO.Path.GetFileNameWithoutExtension(Projpath) & ".exe!"
            workingdlg.okB.Show()
            workingdlg.openB.Show()
            workingdlg.ShowDialog()
            steplist.Add("Done and closed.")
        Catch ex As Exception
            steplist.Add("!!! Error encountered: " & ex.Message)
            ' Options is logged as it stands, which is "000" when no flags were passed.
            steplist.Add("Command state " & Options)
            errordialog.log.Items.Clear()
            For Each itm As String In steplist
                errordialog.log.Items.Add(itm)
            Next
            errordialog.ShowDialog()
        End Try
    End Sub

End Module
