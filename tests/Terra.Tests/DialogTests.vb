''' <summary>Requests through the dialog (Voreinstellung = ja).</summary>
Public Class DialogTests
    <Fact>
    Public Sub DialogStartsFromConfAndButtonWritesIt()
        ' With Schnittstelle = 2 the dialog must open titled "DVB-C". Three Tabs reach the button,
        ' so the conf's shutdown 3 and format 2 are written unchanged, with ZDF's cable key
        ' C-0001.
        Using t As New TerraRun("Voreinstellung = ja", "Schnittstelle = 2", "Shutdown = 3", "RecFormat = 2")
            t.Start(TerraRun.Request("ZDF", "20", "15", "1800"))
            t.Keys("DVB-C", "Tab Tab Tab Return")
            t.Ends()
            Dim e = t.Entries().Single()
            Assert.Equal({"C-0001", "3", "3", "2"}, {e.@ChannelKey, e.@Shutdown, e.@ShutdownMode, e.@TvRecFormat})
            ' The two task files are the wake task and the recorder task.
            Assert.Equal(2, t.TaskNames().Length)
        End Using
    End Sub

    <Fact>
    Public Sub ChosenSourceShutdownAndFormatAreWritten()
        Using t As New TerraRun("Voreinstellung = ja")
            t.Start(TerraRun.Request("Sat_1", "20", "15", "1800"))
            ' Down in the source field turns "DVB-T" into "DVB-S", and the next Keys call finds
            ' the window by that new title. Sat_1 then gets the satellite key S-0002, and the two
            ' further Downs set shutdown and format to 1.
            t.Keys("DVB-T", "Down")
            t.Keys("DVB-S", "Tab Down Tab Down Tab Return")
            t.Ends()
            Dim e = t.Entries().Single()
            Assert.Equal({"S-0002", "1", "1"}, {e.@ChannelKey, e.@Shutdown, e.@TvRecFormat})
            Assert.Equal(2, t.TaskNames().Length)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowWritesAsWell()
        Using t As New TerraRun("Voreinstellung = ja")
            t.Start(TerraRun.Request("ZDF", "20", "15", "1800"))
            ' The window is closed through the window manager instead of the button. It still
            ' writes ZDF with the key T-0002 of the sample conf's DVB-T source.
            t.Close("DVB-T")
            t.Ends()
            Assert.Equal("T-0002", t.Entries().Single().@ChannelKey)
            Assert.Equal(2, t.TaskNames().Length)
        End Using
    End Sub

    <Fact>
    Public Sub EmptySourceShowsMessageAndWritesNothing()
        Using t As New TerraRun("Voreinstellung = ja")
            t.Start(TerraRun.Request("ZDF", "20", "15", "1800"))
            ' BackSpace empties the focused source field. The button press then shows a message,
            ' which Answer dismisses, and no entry or task follows.
            t.Keys("DVB-T", "BackSpace Tab Tab Tab Return")
            t.Answer()
            t.AssertNothingWritten()
        End Using
    End Sub
End Class
