''' <summary>The stored entry runs from 20:15 to 20:45 local time (19:15 UTC) on 22.12.2026.</summary>
Public Class OverlapTests
    ''' <summary>
    ''' The stored entry covers 20:15 to 20:45 local time. 20:45 for 600 s starts just as it ends,
    ''' and 19:45 for 1800 s ends just as it starts, so a shared boundary alone counts as a clash.
    ''' </summary>
    <Theory>
    <InlineData("20", "30", "600")>
    <InlineData("20", "00", "1200")>
    <InlineData("20", "00", "3600")>
    <InlineData("20", "45", "600")>
    <InlineData("19", "45", "1800")>
    Public Sub ClashShowsMessageEndsAndLeavesListUnchanged(hour As String, minute As String, duration As String)
        Using t As New TerraRun("Voreinstellung = nein", "Modus = Single")
            t.Store(TerraRun.Entry("Krimi", 19, 15))
            Dim before As String = File.ReadAllText(t.TimerList)
            t.RunAnswering(TerraRun.Request("ZDF", hour, minute, duration))
            Assert.Equal(before, File.ReadAllText(t.TimerList))
            Assert.Empty(t.TaskNames())
        End Using
    End Sub

    <Fact>
    Public Sub OtherModusDoesNotCheck()
        Using t As New TerraRun("Voreinstellung = nein", "Modus = Multi")
            t.Store(TerraRun.Entry("Krimi", 19, 15))
            ' This is the same 20:30 request as the first clash case. Under Modus = Multi it is
            ' stored beside the stored entry.
            t.Run(TerraRun.Request("ZDF", "20", "30", "600"))
            Assert.Equal(2, t.Entries().Count)
        End Using
    End Sub
End Class
