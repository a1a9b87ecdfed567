' Stand-in for NSIS's Windows MAKENSIS.EXE, which cannot run here: it hands its command line on
' to Debian's makensis, with a switch written as /X given as -X, and returns makensis's exit code.
Module MAKENSIS
    Function Main(args() As String) As Integer
        Dim handed As New List(Of String)
        For Each arg As String In args
            ' A switch has no further slash; the script's path, which begins with / too, has.
            If arg.StartsWith("/") AndAlso arg.IndexOfAny({"/"c, "\"c}, 1) < 0 Then
                arg = "-" & arg.Substring(1)
            End If
            handed.Add("""" & arg & """")
        Next
        Dim info As New ProcessStartInfo("makensis", String.Join(" ", handed))
        info.UseShellExecute = False
        Dim proc As Process = Process.Start(info)
        proc.WaitForExit()
        Return proc.ExitCode
    End Function
End Module
