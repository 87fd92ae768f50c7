''' <summary>
''' Terra must show a message, which is answered, and end without any timer entry or task file in
''' two cases: when terraHCHT.conf is missing, and when the conf line beginning "Shutdown" has been
''' blanked.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub NoConfShowsMessageAndEndsWithoutWriting()
        Using t As New TerraRun("Voreinstellung = nein")
            File.Delete(t.Conf)
            t.RunAnswering(TerraRun.Request("Das_Erste_ARD", "20", "15", "1800"))
            t.AssertNothingWritten()
        End Using
    End Sub

    <Fact>
    Public Sub ConfLackingOneOfTheFirstNineLinesShowsMessageAndEnds()
        Using t As New TerraRun("Voreinstellung = nein")
            File.WriteAllLines(t.Conf, File.ReadAllLines(t.Conf).Select(Function(l) If(l.StartsWith("Shutdown"), "", l)))
            t.RunAnswering(TerraRun.Request("Das_Erste_ARD", "20", "15", "1800"))
            t.AssertNothingWritten()
        End Using
    End Sub
End Class
