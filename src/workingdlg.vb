''' <summary>
''' Dialog that either just closes or starts the project-named executable on the desktop, then
''' closes.
''' </summary>
Public Class workingdlg

    Private Sub okB_Click(sender As System.Object, e As System.EventArgs) Handles okB.Click
        Me.Close()
    End Sub

    Private Sub openB_Click(sender As System.Object, e As System.EventArgs) Handles openB.Click
        Dim exePath As String
        ' For a Projpath such as C:\work\game.proj, this gives Desktop\game.exe; the project's
        ' folder is dropped.
        exePath = Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\" & System.IO.Path.GetFileNameWithoutExtension(Bingo2Exe.Projpath) & ".exe"
        System.Diagnostics.Process.Start(exePath)

        Me.Close()
    End Sub
End Class
