<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the built Terra.exe as the TV guide does, in a fresh copy of the sample settings and the
''' recorder's files that stands for %windir%, and answers its windows with xdotool and wmctrl.
''' </summary>
Public Class TerraRun
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "terra-" & Path.GetRandomFileName())
    Public ReadOnly Tasks As String = Path.Combine(Folder, "System32", "Tasks", "TerraTec")
    Public ReadOnly TimerList As String = Path.Combine(Folder, "timerlist.xml")
    Public ReadOnly Conf As String = Path.Combine(Folder, "terraHCHT.conf")
    Private terra As Process

    ''' <summary>Each setting replaces the conf line of its keyword, as "Modus = Multi".</summary>
    Public Sub New(ParamArray settings() As String)
        Directory.CreateDirectory(Tasks)
        For Each sample In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "sample"))
            File.Copy(sample, Path.Combine(Folder, Path.GetFileName(sample)))
        Next
        Dim lines As String() = File.ReadAllLines(Conf)
        For Each setting In settings
            lines(Array.FindIndex(lines, Function(l) l.StartsWith(setting.Split(" "c)(0) & " "))) = setting
        Next
        File.WriteAllLines(Conf, lines)
    End Sub

    ''' <summary>The request for "Tatort" on 22.12.2026 with file name, timer id and user name.</summary>
    Public Shared Function Request(station As String, hour As String, minute As String, duration As String, Optional title As String = "Tatort", Optional user As String = "anna") As String()
        Return {title, station, "tatort", duration, hour, minute, "22", "12", "2026", "4711", user}
    End Function

    ''' <summary>A stored entry in the layout Terra writes, for the given UTC start on 22.12.2026.</summary>
    Public Shared Function Entry(title As String, hourUtc As Integer, minute As Integer) As String
        Return $"      <TimerEntry Channel=""ZDF"" StartYearUTC=""2026"" StartMonthUTC=""11"" StartDayUTC=""22"" StartHourUTC=""{hourUtc}"" StartMinuteUTC=""{minute}"" StartSecondUTC=""0"" ChannelKey=""T-0002"" Title=""{title}"" Text="""" DurationSecs=""1800"" Sunday=""0""/>"
    End Function

    Public Sub Store(ParamArray entries() As String)
        Dim lines = File.ReadAllLines(TimerList).ToList()
        lines.InsertRange(3, entries)
        File.WriteAllLines(TimerList, lines)
    End Sub

    Public Sub Start(ParamArray args() As String)
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "Terra.exe") & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .WorkingDirectory = Folder}
        info.EnvironmentVariables("windir") = Folder
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("LANG") = "de_DE.UTF-8"
        info.EnvironmentVariables("TZ") = "Europe/Berlin"
        terra = Process.Start(info)
    End Sub

    ''' <summary>Runs the request and waits for Terra to end by itself.</summary>
    Public Sub Run(ParamArray args() As String)
        Start(args)
        Ends()
    End Sub

    ''' <summary>Runs the request, answers the message it shows and waits for Terra to end.</summary>
    Public Sub RunAnswering(ParamArray args() As String)
        Start(args)
        Answer()
        Ends()
    End Sub

    Public Sub AssertNothingWritten()
        Assert.Empty(Entries())
        Assert.Empty(TaskNames())
    End Sub

    Public Sub Ends()
        Assert.True(terra.WaitForExit(60000), "Terra did not end")
    End Sub

    ''' <summary>Waits for the visible window of that title and returns its id.</summary>
    Public Function Window(title As String) As String
        For attempt = 1 To 120
            Dim found As String = Tool("xdotool", "search --onlyvisible --name ""^" & title.Replace(".", "\.") & "$""")
            If found <> "" Then Return found.Split({vbLf}, StringSplitOptions.None)(0)
            Threading.Thread.Sleep(500)
        Next
        Assert.Fail("no window " & title)
        Return Nothing
    End Function

    Public Sub Keys(title As String, keys As String)
        Tool("xdotool", "windowactivate --sync " & Window(title) & " key --delay 100 " & keys)
        Threading.Thread.Sleep(500)
    End Sub

    ''' <summary>Checks that a message box opened and presses its OK button.</summary>
    Public Sub Answer()
        Keys("Terra", "Return")
    End Sub

    ''' <summary>Closes the window as a user does, through the window manager.</summary>
    Public Sub Close(title As String)
        Window(title)
        Tool("wmctrl", "-c " & title)
    End Sub

    Private Shared Function Tool(name As String, args As String) As String
        Dim info As New ProcessStartInfo(name, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    Public Function Entries() As List(Of XElement)
        Return XDocument.Load(TimerList).Descendants("TimerEntry").ToList()
    End Function

    Public Function TaskNames() As String()
        Return Directory.GetFiles(Tasks).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If terra IsNot Nothing AndAlso Not terra.HasExited Then terra.Kill()
        Directory.Delete(Folder, True)
    End Sub
End Class
