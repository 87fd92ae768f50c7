''' <summary>Requests written without the dialog (Voreinstellung = nein).</summary>
Public Class RecordingTests
    <Fact>
    Public Sub RequestWritesEntryBackupAndBothTasks()
        Using t As New TerraRun("Voreinstellung = nein", "Shutdown = 2", "RecFormat = 1")
            t.Store(TerraRun.Entry("Krimi", 10, 0))
            Dim before As String = File.ReadAllText(t.TimerList)
            ' The title carries & and <, and the user name carries an apostrophe. They must come
            ' back unchanged through the XML attributes.
            t.Run(TerraRun.Request("Das_Erste_ARD", "20", "15", "1800", "Tom & Jerry <1>", "o'neil"))

            Dim entries = t.Entries()
            Assert.Equal(2, entries.Count)
            ' The new entry must come first and the stored "Krimi" entry second.
            Assert.Equal("Krimi", entries(1).@Title)
            Dim e = entries(0)
            ' Das_Erste_ARD is stored as "Das Erste" with key T-0001. 20:15 local time under TZ
            ' Europe/Berlin, one hour ahead in December, gives 19:15 UTC. The month is written as
            ' 11 for December, and Shutdown = 2 fills both Shutdown and ShutdownMode.
            Assert.Equal({"Das Erste", "T-0001", "2026", "11", "22", "19", "15", "Tom & Jerry <1>", "o'neil", "1800", "2", "2", "1", "Aufnahmen"},
                         {e.@Channel, e.@ChannelKey, e.@StartYearUTC, e.@StartMonthUTC, e.@StartDayUTC, e.@StartHourUTC, e.@StartMinuteUTC, e.@Title, e.@UserName, e.@DurationSecs, e.@Shutdown, e.@ShutdownMode, e.@TvRecFormat, e.@RecordingDir})
            Assert.Equal(before, File.ReadAllText(Path.Combine(t.Folder, "timerlist0.xml")))

            ' Each name is THCScheduledTask plus the local start as yyyy-MM-dd-HH-mm. The wake
            ' task is named two minutes before the recording.
            Assert.Equal({"THCScheduledTask2026-12-22-20-13", "THCScheduledTask2026-12-22-20-15"}, t.TaskNames())
            Dim wake = XDocument.Load(Path.Combine(t.Tasks, "THCScheduledTask2026-12-22-20-13")).Root
            ' The wake task starts at 20:13:30 and ends at 20:43:00, two minutes before the
            ' recording ends. It runs the quoted InstTool.exe with empty arguments.
            Assert.Equal({"2026-12-22T20:13:30", "2026-12-22T20:43:00", """TerraTec\InstTool.exe""", ""},
                         {wake...<StartBoundary>.Value, wake...<EndBoundary>.Value, wake...<Command>.Value, wake...<Arguments>.Value})
            Dim recorder = XDocument.Load(Path.Combine(t.Tasks, "THCScheduledTask2026-12-22-20-15")).Root
            ' The recorder starts 30 s after 20:15 and ends at 20:45:00, the start plus 1800 s.
            Assert.Equal({"2026-12-22T20:15:30", "2026-12-22T20:45:00", """TerraTec\CinergyDVR.exe""", "-scheduler -silent"},
                         {recorder...<StartBoundary>.Value, recorder...<EndBoundary>.Value, recorder...<Command>.Value, recorder...<Arguments>.Value})
        End Using
    End Sub

    ''' <summary>
    ''' Schnittstelle 0 to 3 selects the section whose keys start with T, S, C or A. Keys are
    ''' numbered per section, so ZDF is T-0002 but C-0001. The station Sat_1 is found and stored as
    ''' "Sat.1", and n_tv as "n-tv".
    ''' </summary>
    <Theory>
    <InlineData("0", "ZDF", "T-0002", "ZDF")>
    <InlineData("1", "n-tv", "S-0003", "n-tv")>
    <InlineData("2", "ZDF", "C-0001", "ZDF")>
    <InlineData("3", "Sat.1", "A-0002", "Sat.1")>
    <InlineData("0", "Sat_1", "T-0003", "Sat.1")>
    <InlineData("2", "n_tv", "C-0002", "n-tv")>
    Public Sub EachSourceLooksTheStationUpInItsSection(source As String, station As String, key As String, name As String)
        Using t As New TerraRun("Voreinstellung = nein", "Schnittstelle = " & source)
            t.Run(TerraRun.Request(station, "20", "15", "1800"))
            Dim e = t.Entries().Single()
            Assert.Equal({name, key}, {e.@Channel, e.@ChannelKey})
        End Using
    End Sub

    <Theory>
    <InlineData("0", "n-tv")>
    <InlineData("1", "Das_Erste_ARD")>
    Public Sub StationMissingFromTheSectionShowsMessageAndWritesNothing(source As String, station As String)
        Using t As New TerraRun("Voreinstellung = nein", "Schnittstelle = " & source)
            t.RunAnswering(TerraRun.Request(station, "20", "15", "1800"))
            t.AssertNothingWritten()
        End Using
    End Sub

    <Fact>
    Public Sub DurationOverHalfAnHourShowsMessageAndIsCut()
        Using t As New TerraRun("Voreinstellung = nein")
            ' 5400 s, 90 minutes, is over the limit. After the message the entry is stored with
            ' 1800 s.
            t.RunAnswering(TerraRun.Request("ZDF", "20", "15", "5400"))
            Assert.Equal("1800", t.Entries().Single().@DurationSecs)
        End Using
    End Sub

    <Fact>
    Public Sub OtherSchedulerFolderPutsTasksInTheRoot()
        ' With Schedulerpfad = Windows both tasks go to System32\Tasks itself. GetFiles there
        ' counts only files, so the empty TerraTec folder is not counted.
        Using t As New TerraRun("Voreinstellung = nein", "Schedulerpfad = Windows")
            t.Run(TerraRun.Request("ZDF", "20", "15", "1800"))
            Assert.Empty(t.TaskNames())
            Assert.Equal(2, Directory.GetFiles(Path.GetDirectoryName(t.Tasks)).Length)
        End Using
    End Sub

    <Fact>
    Public Sub EarlierTaskFileAlreadyThereStillGetsBothTasks()
        Using t As New TerraRun("Voreinstellung = nein")
            ' An empty task file with an earlier date is already present. It must neither stop the
            ' run nor be removed.
            File.WriteAllText(Path.Combine(t.Tasks, "THCScheduledTask2026-12-20-20-13"), "")
            t.Run(TerraRun.Request("ZDF", "20", "15", "1800"))
            Assert.Single(t.Entries())
            Assert.Equal({"THCScheduledTask2026-12-20-20-13", "THCScheduledTask2026-12-22-20-13", "THCScheduledTask2026-12-22-20-15"}, t.TaskNames())
        End Using
    End Sub

    <Fact>
    Public Sub UnpaddedDateGivesPaddedTaskNamesThatALaterRunReads()
        Using t As New TerraRun("Voreinstellung = nein")
            ' The arguments are title, station, file name, duration, hour 9, minute 5, day 5,
            ' month 1, year 2027, id and user. The names come out as 2027-01-05-09-05 and 09-03,
            ' and the second run must still store its request beside these files.
            t.Run("Krimi", "ZDF", "krimi", "1800", "9", "5", "5", "1", "2027", "4712", "anna")
            t.Run(TerraRun.Request("ZDF", "20", "15", "1800"))
            Assert.Equal(2, t.Entries().Count)
            Assert.Equal({"THCScheduledTask2026-12-22-20-13", "THCScheduledTask2026-12-22-20-15", "THCScheduledTask2027-01-05-09-03", "THCScheduledTask2027-01-05-09-05"}, t.TaskNames())
        End Using
    End Sub
End Class
