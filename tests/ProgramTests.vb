Imports System.IO
Imports System.IO.Compression
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the built program as a user does (mono bingo2exe.exe ARGS, MONO_IOMAP=all) in a temporary
' copy of its folder, with HOME in a temporary folder, and reads and clicks its windows with
' xdotool. Needs an X display (xvfb-run) and a build of src/bingo2exe.vbproj.
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' AppContext.BaseDirectory is the test output folder, four levels below the repository root,
    ''' where src/bin/Debug/net48 holds the program build.
    ''' </summary>
    Private Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own fresh temporary root
    ''' holding the copied program (app), the fake home folder and the project files written by
    ''' Project.
    ''' </summary>
    Private ReadOnly Root As String = Directory.CreateTempSubdirectory("bingo2exe").FullName
    Private ReadOnly App As String = Path.Combine(Root, "app")
    Private ReadOnly Desktop As String = Path.Combine(Root, "home", "Desktop")
    Private Program As Process

    Public Sub New()
        Dim built As String = Path.Combine(Repo, "src", "bin", "Debug", "net48")
        Directory.CreateDirectory(Path.Combine(App, "kit"))
        Directory.CreateDirectory(Desktop)
        File.Copy(Path.Combine(built, "bingo2exe.exe"), Path.Combine(App, "bingo2exe.exe"))
        ' The icon is left out: the program writes it into the build's kit when started there.
        For Each kitFile As String In Directory.GetFiles(Path.Combine(built, "kit"))
            If Path.GetFileName(kitFile) <> "ProjectIcon.ico" Then File.Copy(kitFile, Path.Combine(App, "kit", Path.GetFileName(kitFile)))
        Next
        ' The copied program folder gets a Stubs link to the NSIS stub files installed on the
        ' system, so the packager runs against the system's NSIS stubs from the copied folder.
        File.CreateSymbolicLink(Path.Combine(App, "Stubs"), "/usr/share/nsis/Stubs")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, so a compiler child still running is stopped
        ' too; the chmod then restores write permission taken away by the read-only case, without
        ' which Directory.Delete would fail.
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill(True)
        Run("chmod", "-R", "u+w", Root)
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>
    ''' Each argument goes through ArgumentList unquoted and without a shell, so paths with spaces
    ''' stay one argument; only standard output is returned, trimmed of the trailing newline.
    ''' </summary>
    Private Shared Function Run(file As String, ParamArray args() As String) As String
        Dim info As New ProcessStartInfo(file) With {.RedirectStandardOutput = True, .RedirectStandardError = True}
        For Each arg As String In args
            info.ArgumentList.Add(arg)
        Next
        Using proc As Process = Process.Start(info)
            Dim output As String = proc.StandardOutput.ReadToEnd()
            proc.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' The project is written in Root, outside the app folder, and its absolute path, which starts
    ''' with /, is what the tests pass to the program.
    ''' </summary>
    Private Function Project(name As String) As String
        Dim projectPath As String = Path.Combine(Root, name)
        File.WriteAllText(projectPath, "project " & name)
        Return projectPath
    End Function

    ' The path is passed unquoted, as typed: the program reads the raw argument text.
    Private Sub Start(args As String)
        Dim info As New ProcessStartInfo("mono", "bingo2exe.exe " & args) With {.WorkingDirectory = App}
        ' MONO_IOMAP=all lets Mono resolve the program's Windows-style paths case-insensitively
        ' and with backslashes, and HOME makes Root/home/Desktop the desktop where the finished
        ' EXE is looked for.
        info.Environment("MONO_IOMAP") = "all"
        info.Environment("HOME") = Path.Combine(Root, "home")
        Program = Process.Start(info)
    End Sub

    Private Shared Function WindowOf(name As String) As String
        ' search --sync waits until a window whose name matches the anchored regex exists; if none
        ' shows, timeout kills xdotool after 30 seconds, output is empty, and the assertion names
        ' the missing window.
        Dim window As String = Run("timeout", "30", "xdotool", "search", "--sync", "--name", name).Split(vbLf)(0)
        Assert.True(window <> "", "no window " & name)
        Return window
    End Function

    ' A window can show before it takes clicks, as on a cold start, so the click waits a moment.
    Private Shared Sub Click(name As String, Optional x As Integer = 5)
        Dim window As String = WindowOf(name)
        Threading.Thread.Sleep(500)
        ' The click lands x pixels right of and 5 pixels below the window's corner; the file
        ' dialog test passes 150 to hit its name field rather than its edge.
        Run("xdotool", "mousemove", "--window", window, x.ToString(), "5", "click", "1")
    End Sub

    Private Sub AssertEnded()
        ' WaitForExit(30000) returns False if the program is still running after 30 seconds, which
        ' fails the test instead of hanging it.
        Assert.True(Program.WaitForExit(30000), "the program did not end")
    End Sub

    ' The EXE's compressed header, inflated: it holds the Exec line with its flags.
    Private Shared Function Header(exe As String) As String
        Dim bytes() As Byte = File.ReadAllBytes(exe)
        ' Latin1 maps every byte to exactly one character, so the index of the marker in the
        ' string is also its byte offset in the file.
        Dim first As Integer = Text.Encoding.Latin1.GetString(bytes).IndexOf("NullsoftInst") - 8
        Using inflated As New DeflateStream(New MemoryStream(bytes, first + 32, bytes.Length - first - 32), CompressionMode.Decompress),
              reader As New StreamReader(inflated, Text.Encoding.Unicode)
            Return reader.ReadToEnd()
        End Using
    End Function

    <Theory>
    <InlineData("kit/runtime.image")>
    <InlineData("read-only")>
    Public Sub StartupCheckStopsWithErrorAndWritesNothing(broken As String)
        ' Both broken setups must make the startup check show an error before anything is written:
        ' no script, no MAKENSIS.EXE and no icon may appear in the app folder.
        If broken = "read-only" Then
            Run("chmod", "a-w", App)
        Else
            File.Delete(Path.Combine(App, broken))
        End If
        Start(Project("game.bingo"))
        WindowOf("^Error$")
        Click("^OK$")
        AssertEnded()
        Assert.Empty(Directory.GetFiles(App, "tmpscript*"))
        Assert.False(File.Exists(Path.Combine(App, "MAKENSIS.EXE")))
        Assert.False(File.Exists(Path.Combine(App, "kit", "ProjectIcon.ico")))
    End Sub

    <Fact>
    Public Sub ProjectIconIsWrittenWhenAbsentAndKeptWhenPresent()
        Dim icon As String = Path.Combine(App, "kit", "ProjectIcon.ico")
        Start("")
        Click("^Cancel$")
        AssertEnded()
        ' The first run must write the icon byte for byte from the project resources; the second
        ' run must leave the planted three bytes alone, showing the icon is written only when
        ' absent.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Repo, "src", "My", "Resources", "ProjectIcon.ico")), File.ReadAllBytes(icon))
        File.WriteAllBytes(icon, {1, 2, 3})
        Start("")
        Click("^Cancel$")
        AssertEnded()
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(icon))
    End Sub

    <Fact>
    Public Sub PromptCancelEndsQuietly()
        Start("")
        WindowOf("^Please select a Bingo project to compile!$")
        Click("^Cancel$")
        AssertEnded()
        Assert.Empty(Directory.GetFileSystemEntries(Desktop))
    End Sub

    <Fact>
    Public Sub CompilesProjectWithOptionsIntoDesktopExe()
        ' The options switch follows the path with no space; per the assertions, 101 turns on
        ' fullscreen and showsource but not hidecontrol, while 1 in ShortOptionsAddNoFlag adds
        ' neither flag.
        Start(Project("my game.bingo") & "/options101")
        WindowOf("^Success! Check your desktop for my game.exe!$")
        Assert.Empty(Directory.GetFiles(App, "tmpscript*"))
        Assert.True(File.Exists(Path.Combine(App, "MAKENSIS.EXE")))
        Dim exe As String = Path.Combine(Desktop, "my game.exe")
        Dim listing As String = Run("7z", "l", exe)
        For Each packed As String In {"Bingo.exe", "runtime.image", "Mpeg3Plugin.dll", "ScratchPlugin.dll", "UnicodePlugin.dll", "WeDoPlugin.dll", "my game.bingo"}
            ' The leading slash makes each name match as a full file name after a folder separator
            ' in 7z's listing, not as the tail of a longer name.
            Assert.Contains("/" & packed, listing)
        Next
        Dim runLine As String = Header(exe)
        Assert.Contains("my game.bingo"" ""fullscreen"" ""showsource""", runLine)
        Assert.DoesNotContain("hidecontrol", runLine)
        ' kit\ProjectIcon.ico's image, after its 22-byte file header, is the EXE's icon.
        Dim icon() As Byte = File.ReadAllBytes(Path.Combine(App, "kit", "ProjectIcon.ico"))
        ' Every byte of the icon file after offset 22 must occur verbatim somewhere in the EXE.
        Assert.Contains(Text.Encoding.Latin1.GetString(icon, 22, icon.Length - 22), Text.Encoding.Latin1.GetString(File.ReadAllBytes(exe)))
        Click("^OK$")
        AssertEnded()
    End Sub

    <Fact>
    Public Sub ShortOptionsAddNoFlag()
        Start(Project("short.bingo") & "/options1")
        WindowOf("^Success! Check your desktop for short.exe!$")
        Dim runLine As String = Header(Path.Combine(Desktop, "short.exe"))
        Assert.Contains("short.bingo""", runLine)
        Assert.DoesNotContain("fullscreen", runLine)
        Assert.DoesNotContain("showsource", runLine)
    End Sub

    <Fact>
    Public Sub QuotedPathIsCompiled()
        Start("""" & Project("quoted game.bingo") & """")
        WindowOf("^Success! Check your desktop for quoted game.exe!$")
        Assert.True(File.Exists(Path.Combine(Desktop, "quoted game.exe")))
    End Sub

    <Fact>
    Public Sub ExistingScriptIsKept()
        ' A script already named tmpscript0.nsi must survive unchanged, and after compiling no
        ' tmpscript1.nsi may remain either.
        Dim script As String = Path.Combine(App, "tmpscript0.nsi")
        File.WriteAllText(script, "kept")
        Start(Project("game.bingo"))
        WindowOf("^Success! Check your desktop for game.exe!$")
        Assert.Equal("kept", File.ReadAllText(script))
        Assert.False(File.Exists(Path.Combine(App, "tmpscript1.nsi")))
        Assert.True(File.Exists(Path.Combine(Desktop, "game.exe")))
    End Sub

    <Fact>
    Public Sub PromptedPathIsCompiled()
        Dim typed As String = Project("typed.bingo")
        Start("")
        ' The click focuses the dialog's name field, so the typed absolute path and Return open
        ' the project as if chosen by hand.
        Click("^File name:$", 150)
        Run("xdotool", "type", typed)
        Run("xdotool", "key", "Return")
        WindowOf("^Success! Check your desktop for typed.exe!$")
        Assert.True(File.Exists(Path.Combine(Desktop, "typed.exe")))
    End Sub

    ' A text file as MAKENSIS.EXE cannot be started; without a desktop folder the packager fails.
    <Theory>
    <InlineData("MAKENSIS.EXE", "Launching compiler process...")>
    <InlineData("Desktop", "Waiting for compiler to return success...")>
    Public Sub ErrorDialogCopiesLog(broken As String, failedStep As String)
        ' Each broken setup must fail at a different step, and the step named in the log tells
        ' them apart.
        If broken = "Desktop" Then
            Directory.Delete(Desktop)
        Else
            File.WriteAllText(Path.Combine(App, "MAKENSIS.EXE"), "not a program")
        End If
        Start(Project("game.bingo") & "/options101")
        Click("^Copy log to clipboard$")
        Dim log As String = ""
        ' The copy reaches the clipboard asynchronously, so it is polled up to 50 times 200 ms,
        ' ten seconds in all, until xclip returns text.
        For attempt As Integer = 1 To 50
            log = Run("xclip", "-o", "-selection", "clipboard")
            If log <> "" Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' The failed step must be the line right before the error line; \r?\n accepts both Windows
        ' and Unix line endings in the log.
        Assert.Matches("(?m)^" & Text.RegularExpressions.Regex.Escape(failedStep) & "\r?\n!!! Error encountered: ", log)
        ' The log must also record the options 101 passed on the command line.
        Assert.Contains("Command state 101", log)
        Click("^OK$")
        AssertEnded()
    End Sub
End Class
