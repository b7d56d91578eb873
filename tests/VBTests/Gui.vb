' The tests drive one display and one database, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the project's forms as a person does: real windows under Xvfb (DISPLAY), keys typed by
''' xdotool into the window that has the given title.
''' </summary>
Module Gui
    Public ReadOnly BinDir As String = IO.Path.GetDirectoryName(New Uri(GetType(Gui).Assembly.CodeBase).LocalPath)

    ''' <summary>
    ''' Waits for a window titled exactly so (a control's window is titled with its text), focuses
    ''' it and types the keys (xdotool key names), or clicks it when keys is "click".
    ''' </summary>
    Public Function Answer(ByVal title As String, ByVal keys As String, Optional ByVal seconds As Integer = 40) As Boolean
        Dim id As String = ""
        Dim until As Date = Now.AddSeconds(seconds)
        Do While id = "" And Now < until
            id = Xdo("search --onlyvisible --name ""^" & title & "$""").Split(ControlChars.Lf)(0).Trim()
            If id = "" Then Thread.Sleep(300)
        Loop
        If id = "" Then Return False
        Thread.Sleep(400)
        If keys = "click" Then
            Xdo("mousemove --window " & id & " 5 5 click 1")
        Else
            Xdo("windowfocus --sync " & id)
            Xdo("key --delay 80 " & keys)
        End If
        Return True
    End Function

    ''' <summary>Answers the dialog from a background thread while the caller's code shows it.</summary>
    Public Function AnswerLater(ByVal title As String, ByVal keys As String) As Thread
        Dim t As New Thread(Sub() Answer(title, keys))
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>Raises a control's key or click event (method "OnKeyDown", "OnKeyPress", "OnClick") as a keystroke would.</summary>
    Public Sub Press(ByVal target As Control, ByVal e As EventArgs, ByVal method As String)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    Private Function Xdo(ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim s As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s
    End Function

    ''' <summary>
    ''' Starts one of the built programs with mono in workDir; each (title, keys) pair is answered
    ''' in turn; a step with no keys only waits for its window, then ends the program. Returns what
    ''' the program wrote to standard output.
    ''' </summary>
    Public Function RunProgram(ByVal exe As String, ByVal args As String, ByVal workDir As String, ByVal ParamArray steps() As String) As String
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(BinDir, exe) & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = workDir}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Mono's file dialog opens in the folder it last used, kept under HOME; a fresh HOME opens it in workDir.
        psi.EnvironmentVariables("HOME") = workDir
        Dim p As Process = Process.Start(psi)
        Dim output = p.StandardOutput.ReadToEndAsync()
        For i As Integer = 0 To steps.Length - 1 Step 2
            If steps(i + 1) = "" AndAlso Answer(steps(i), "Shift") Then
                p.Kill()
            ElseIf Not Answer(steps(i), steps(i + 1)) Then
                If Not p.HasExited Then p.Kill()
                Throw New Exception("no window " & steps(i) & "; output: " & output.Result)
            End If
        Next
        If Not p.WaitForExit(40000) Then
            p.Kill()
            Throw New Exception("the program did not end; output: " & output.Result)
        End If
        Return output.Result
    End Function

    Public Function NewWorkDir() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "talmeren-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function
End Module
