''' <summary>Started as "&lt;Title&gt; DeleteEntry".</summary>
Public Class DeleteTests
    <Fact>
    Public Sub EntriesOfTheTitleGoAndBackupKeepsTheList()
        Using t As New TerraRun()
            ' Store inserts these lines before the fourth line of the sample list. The three
            ' "Tatort" entries are not next to each other, so all of them must go by title,
            ' whatever their position.
            t.Store(TerraRun.Entry("Tatort", 10, 0), TerraRun.Entry("Tatort", 12, 0), TerraRun.Entry("Krimi", 14, 0), TerraRun.Entry("Tatort", 16, 0))
            Dim before As String = File.ReadAllText(t.TimerList)
            t.Run("Tatort", "DeleteEntry")
            Assert.Equal({"Krimi"}, t.Entries().Select(Function(e) e.@Title))
            ' timerlist0.xml must hold the list as it was read before anything was deleted, not
            ' the result of the deletion.
            Assert.Equal(before, File.ReadAllText(Path.Combine(t.Folder, "timerlist0.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyListWithClosingTagOnLineFourStaysWhole()
        Using t As New TerraRun()
            ' The list has no entries, and its closing tag is on the fourth line, where Store
            ' would insert. Entries reloads the file with XDocument, so a damaged file fails the
            ' test.
            File.WriteAllText(t.TimerList, "<?xml version=""1.0""?>" & vbLf & "<Timerlist>" & vbLf & "<TimerEntries>" & vbLf & "</TimerEntries>" & vbLf & "</Timerlist>" & vbLf)
            t.RunAnswering("Tatort", "DeleteEntry")
            Assert.Empty(t.Entries())
        End Using
    End Sub

    <Fact>
    Public Sub NoTimerListShowsMessage()
        Using t As New TerraRun()
            File.Delete(t.TimerList)
            ' Two message boxes are expected and each one is answered. The list must not be
            ' created afterwards.
            t.Start("Tatort", "DeleteEntry")
            t.Answer()
            t.Answer()
            t.Ends()
            Assert.False(File.Exists(t.TimerList))
        End Using
    End Sub
End Class
