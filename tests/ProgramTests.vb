' Each test starts the built htm2line.exe as a child process on the display of the test run
' and drives its windows with xdotool. The tests share that display, so they stay in one class.
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new class instance for each test, so every test gets its own empty temporary
    ''' folder, and Dispose removes it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Every child that Start launches is recorded here, so Dispose can end any program or tool a
    ''' test left running.
    ''' </summary>
    Private ReadOnly started As New List(Of Process)

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    ''' <summary>
    ''' Still-running children are killed and awaited before the folder is deleted recursively,
    ''' together with any .bak files the program wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(dir, True)
    End Sub

    Private Function Start(fileName As String, args As String) As Process
        ' UseShellExecute must be False to redirect output and set environment variables; the
        ' redirected stdout is what Sh reads.
        Dim info As New ProcessStartInfo(fileName, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p = Process.Start(info)
        started.Add(p)
        Return p
    End Function

    Private Function Sh(fileName As String, args As String) As String
        Dim p = Start(fileName, args)
        ' Output is read to the end before waiting, so a child that fills the pipe cannot block
        ' while the test waits for it to exit.
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    Private Function RunProgram(Optional fileName As String = "") As Process
        ' The exe path is quoted in case it contains spaces. With a file argument the program
        ' converts the file and exits; with no argument it shows its window.
        Return Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "htm2line.exe") & """ " & fileName)
    End Function

    ''' <summary>
    ''' Polls every 200 ms for up to 30 seconds. It returns False instead of throwing, so each
    ''' caller decides what to assert.
    ''' </summary>
    Private Function WaitFor(check As Func(Of Boolean)) As Boolean
        Dim limit = DateTime.Now.AddSeconds(30)
        Do Until check()
            If DateTime.Now > limit Then Return False
            Thread.Sleep(200)
        Loop
        Return True
    End Function

    Private Function WindowNamed(name As String) As String
        ' The pattern "." matches every window with a non-empty name. Each name is compared
        ' exactly after the trailing newline is trimmed, and the first matching id wins.
        For Each id In Sh("xdotool", "search --name .").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If Sh("xdotool", "getwindowname " & id).TrimEnd(vbLf) = name Then Return id
        Next
        Return Nothing
    End Function

    Private Function WaitForWindow(name As String) As String
        Dim id As String = Nothing
        ' The lambda assigns the captured id, so the id found on the successful poll is the one
        ' returned.
        Assert.True(WaitFor(Function()
                                id = WindowNamed(name)
                                Return id IsNot Nothing
                            End Function), "no window " & name)
        Return id
    End Function

    Private Sub Click(name As String)
        ' Clicks at 8,8 inside the window found by name, so a button window matched by its caption
        ' is what receives the click.
        Sh("xdotool", "mousemove --window " & WaitForWindow(name) & " 8 8 click 1")
    End Sub

    ' Picks files in the open dialog by typing their quoted full paths into its File name box.
    Private Sub Choose(ParamArray files As String())
        Click("Загрузить файлы")
        WaitForWindow("Выберите один или несколько файлов")
        ' Pauses so the typed text reaches the dialog's File name box.
        Thread.Sleep(1000)
        ' Each path is wrapped in double quotes and the paths are separated by spaces. The single
        ' quotes keep the whole list as one argument to type.
        Sh("xdotool", "type --delay 20 '""" & String.Join(""" """, files) & """'")
        Sh("xdotool", "key Return")
    End Sub

    Private Function Created(fileName As String, text As String) As String
        Dim full = Path.Combine(dir, fileName)
        File.WriteAllText(full, text)
        Return full
    End Function

    <Fact>
    Public Sub ConsoleModeConvertsTheFileAndKeepsTheOriginal()
        ' Tabs and space runs become single spaces and the CRLF lines are joined, so the text
        ' becomes "a { color: red; } b {x:1}" with no trailing space.
        Dim original = "a {" & vbTab & "color:   red;  }" & vbCrLf & vbTab & " b" & vbTab & vbTab & "{x:1}  " & vbCrLf
        Dim css = Created("a.css", original)
        Assert.True(RunProgram(css).WaitForExit(30000))
        Assert.Equal("a { color: red; } b {x:1}", File.ReadAllText(css))
        Assert.Equal(original, File.ReadAllText(css & ".bak"))
    End Sub

    <Fact>
    Public Sub BlankLinesStayEmptyFilesStayEmptyAndAnOldBakIsReplaced()
        ' "a", "", "b" are joined with single spaces, giving "a  b"; the empty line keeps its own
        ' gap instead of being collapsed.
        Dim css = Created("a.css", "a" & vbLf & vbLf & "b" & vbLf)
        Created("a.css.bak", "old")
        Dim js = Created("b.js", "")
        Assert.True(RunProgram(css).WaitForExit(30000))
        Assert.True(RunProgram(js).WaitForExit(30000))
        Assert.Equal("a  b", File.ReadAllText(css))
        Assert.Equal("a" & vbLf & vbLf & "b" & vbLf, File.ReadAllText(css & ".bak"))
        Assert.Equal("", File.ReadAllText(js))
        Assert.True(File.Exists(js & ".bak"))
    End Sub

    <Fact>
    Public Sub MoreThan99999LinesIsAnErrorThatLeavesTheFile()
        ' 100000 numbered lines, one more than the limit the test name states.
        Dim text = String.Join(vbLf, Enumerable.Range(1, 100000)) & vbLf
        Dim htm = Created("big.htm", text)
        Dim console = RunProgram(htm)
        Assert.True(console.WaitForExit(30000))
        ' Console mode reports the error with exit code 1. The same file is then picked in window
        ' mode, and its message is confirmed with OK.
        Assert.Equal(1, console.ExitCode)
        Dim program = RunProgram()
        Choose(htm)
        Click("OK")
        Assert.True(program.WaitForExit(30000))
        Assert.Equal(text, File.ReadAllText(htm))
        Assert.False(File.Exists(htm & ".bak"))
    End Sub

    <Fact>
    Public Sub OpenConvertsEveryPickedFile()
        Dim css = Created("a.css", " a" & vbTab & "{ }" & vbLf & "b" & vbLf)
        ' The long run of spaces keeps the program busy long enough to see the waiting caption.
        Dim js = Created("b.js", "x" & Space(50000) & "=  1;" & vbLf & vbTab & "y()" & vbLf)
        RunProgram()
        Choose(css, js)
        WaitForWindow("Ждите...")
        ' The .bak of the second picked file shows that the conversion reached the last file.
        Assert.True(WaitFor(Function() File.Exists(js & ".bak")))
        WaitForWindow("Загрузить файлы")
        Assert.Equal("a { } b", File.ReadAllText(css))
        Assert.Equal("x = 1; y()", File.ReadAllText(js))
        Assert.Equal(" a" & vbTab & "{ }" & vbLf & "b" & vbLf, File.ReadAllText(css & ".bak"))
    End Sub

    <Fact>
    Public Sub HelpShowsItsMessageAndTheWindowStays()
        Dim program = RunProgram()
        Click("Справка")
        Click("OK")
        Assert.True(WaitFor(Function() WindowNamed("OK") Is Nothing))
        ' Still running after one second means the dismissed message did not end the program.
        Assert.False(program.WaitForExit(1000))
        Assert.NotNull(WindowNamed("Выход"))
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim program = RunProgram()
        Click("Выход")
        Assert.True(program.WaitForExit(30000))
    End Sub

    <Fact>
    Public Sub ClosingFromTheTitleBarIsRefused()
        ' A window manager is started so that wmctrl can list the window and send it a close
        ' request.
        Start("openbox", "")
        Dim program = RunProgram()
        Assert.True(WaitFor(Function() Sh("wmctrl", "-l").Contains("htm2line")))
        Sh("wmctrl", "-c htm2line")
        ' Dismisses the message shown when the close request is refused.
        Click("OK")
        Assert.True(WaitFor(Function() WindowNamed("OK") Is Nothing))
        Assert.False(program.WaitForExit(1000))
        Assert.NotNull(WindowNamed("Выход"))
    End Sub
End Class
