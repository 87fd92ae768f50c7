' Turns a recording request given on the command line into a timer entry in an XML timer list, and
' into scheduled tasks that wake the computer and start the recorder. At startup the configuration
' file in the Windows folder is read line by line into the PATH and PARAMETER fields, which every
' other method reads as shared state. Form1_Load either removes the entries of one title
' (timelistM) or checks the new time against the listed entries (AskRecStart). After that,
' timelist inserts the entry built by Para, which looks the channel up through one of the station
' functions, and scheduler registers the tasks through setScheduler. Depending on the PATH7 switch
' this happens at once, or later from Button1, from closing the form or from Timer1.
Imports System.Xml
Public Class Form1

    ''' <summary>
    ''' Field initializers run when the form is created, so TerraConf runs first; a missing or
    ''' incomplete configuration ends the program before any event handler runs.
    ''' </summary>
    Public conf() As String = TerraConf()
    ''' <summary>
    ''' Each field takes the value of the same-numbered line of the configuration file (PATH0 from
    ''' the first line), whatever key that line holds, so the keys must stand in a fixed order. By
    ''' use in this class: PATH0 is the program folder, PATH1 the timer list, PATH2 its backup,
    ''' PATH3 the recording folder, PATH4 the channel list, PATH5 the scheduler folder name or tool,
    ''' PATH6 the folder scanned for task files, PARAMETER0 and PARAMETER1 the shutdown and record
    ''' format codes, PATH7 the ja/nein switch, PATH8 the source index and PATH9 the check mode.
    ''' </summary>
    Public PATH0 As String = conf(0)
    Public PATH1 As String = conf(1)
    Public PATH2 As String = conf(2)
    Public PATH3 As String = conf(3)
    Public PATH4 As String = conf(4)
    Public PATH5 As String = conf(5)
    Public PATH6 As String = conf(6)
    Public PARAMETER0 As String = conf(7)
    Public PARAMETER1 As String = conf(8)
    Public PATH7 As String = conf(9)
    Public PATH8 As String = conf(10)
    Public PATH9 As String = conf(11)

    ''' <summary>
    ''' Returns the configuration values in a 16-slot array indexed by line number, not by key; a
    ''' slot stays Nothing when its line holds none of the known keys.
    ''' </summary>
    Private Function TerraConf() As Array
        Dim result(15) As String
        Dim conf As Object
        Dim check As Object
        Dim u As Integer

        conf = ""

        ' The file is looked up in the folder named by the windir environment variable; without it
        ' the program shows the expected path and ends.
        check = My.Application.GetEnvironmentVariable("windir") & "\" & "terraHCHT.conf"

        u = 0
        Dim code As Object
        Dim strCode As Object
        code = 0
        strCode = 0

        If System.IO.File.Exists(CStr(check)) Then
        Else
            MsgBox("Achtung!!!" & "Die TerraHCHT.conf Datei ist nicht korrekt installiert!" & vbLf & "Die Datei terraHCHT.conf muss ins TerraHCHT - Verzeichnis kopiert werden!!" & vbLf & "Der Standard-Pfad lautet:" & vbLf & check)
            End
        End If
        Dim sFileRead As New System.IO.StreamReader(System.IO.File.OpenRead(CStr(check)))
        u = 0
        Do While sFileRead.Peek() <> -1
            conf = sFileRead.ReadLine
            ' InStr compares case-insensitively and finds a key anywhere in the line, and the
            ' first matching branch wins. Each Substring offset is the key length plus three,
            ' matching a "Key = value" line: "Shutdown" has 8 characters, so "Shutdown = 1" yields
            ' "1" from offset 11.
            If InStr(conf, "Programmpfad", CompareMethod.Text) Then
                ' A key on the seventeenth line or later raises an index error, as result only has
                ' slots 0 to 15.
                result(u) = conf.Substring(15, Len(conf) - 15)
            ElseIf InStr(conf, "Aufnahmeliste", CompareMethod.Text) Then
                result(u) = conf.Substring(16, Len(conf) - 16)
                ' A missing list file only produces a warning; the path is still stored and
                ' loading goes on.
                If Not System.IO.File.Exists(result(u)) Then
                    MsgBox("Achtung!!!" & "Die timerlist.xml Datei ist nicht vorhanden")
                End If
            ElseIf InStr(conf, "Backupliste", CompareMethod.Text) Then
                result(u) = conf.Substring(14, Len(conf) - 14)
                If Not System.IO.File.Exists(result(u)) Then
                    MsgBox("Achtung!!!" & "Die timerlist0.xml Datei ist nicht vorhanden")
                End If
            ElseIf InStr(conf, "Videospeicherpfad", CompareMethod.Text) Then
                result(u) = conf.Substring(20, Len(conf) - 20)
            ElseIf InStr(conf, "DatabaseChannelpfad", CompareMethod.Text) Then
                result(u) = conf.Substring(22, Len(conf) - 22)
                If Not System.IO.File.Exists(result(u)) Then
                    MsgBox("Achtung!!!" & "Die channel.xml Datei ist nicht vorhanden")
                End If
            ElseIf InStr(conf, "Schedulerpfad", CompareMethod.Text) Then
                result(u) = conf.Substring(16, Len(conf) - 16)
            ElseIf InStr(conf, "Schedulerfile", CompareMethod.Text) Then
                result(u) = conf.Substring(16, Len(conf) - 16)
            ElseIf InStr(conf, "Shutdown", CompareMethod.Text) Then
                result(u) = conf.Substring(11, Len(conf) - 11)
            ElseIf InStr(conf, "RecFormat", CompareMethod.Text) Then
                result(u) = conf.Substring(12, Len(conf) - 12)
            ElseIf InStr(conf, "Voreinstellung", CompareMethod.Text) Then
                result(u) = conf.Substring(17, Len(conf) - 17)
            ElseIf InStr(conf, "Schnittstelle", CompareMethod.Text) Then
                result(u) = conf.Substring(16, Len(conf) - 16)
            ElseIf InStr(conf, "Modus", CompareMethod.Text) Then
                result(u) = conf.Substring(8, Len(conf) - 8)
            End If
            ' u advances for every line, blank or unknown ones included, which keeps slot numbers
            ' equal to line positions.
            u += 1
        Loop
        sFileRead.Close()
        ' A Nothing slot compares equal to "" here, so a blank or unrecognised line among the
        ' first nine ends the program just like an empty value; slots 9 to 11 are not checked.
        If result(0) = "" Or result(1) = "" Or result(2) = "" Or result(3) = "" Or result(4) = "" Or result(5) = "" Or result(6) = "" Or result(7) = "" Or result(8) = "" Then
            MsgBox("Achtung: TerraHCHT.conf Datei ist nicht korrekt geschrieben")
            End
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the one-th word of moreChar, where any character with code 32 or below separates
    ''' words, or "" when there are fewer words. Example: one = 2 and "ab cd ef" marks a boundary at
    ''' position 1 and another at the blank at 3, starts the word at 4, stops at the blank at 6 and
    ''' returns Mid(4, 2) = "cd"; pfad is not read.
    ''' </summary>
    Private Function GetWord(ByVal one As Integer, ByVal moreChar As String, ByVal pfad As String) As String
        Dim i As Integer
        Dim word As String
        Dim blank As Object
        Dim Anfang As Object
        Dim Ende As Object
        word = ""
        i = 0
        blank = 0
        Anfang = 0
        Ende = 0
        ' The first character always counts as a boundary, so with one = 1 a word at the very
        ' start is found; leading blanks are skipped before the word start is taken.
        For i = 1 To Len(moreChar)
            If Asc(GetChar(moreChar, i)) <= 32 Or i <= 1 Then
                blank = blank + 1
                Do Until Asc(GetChar(moreChar, i)) > 32 Or i >= Len(moreChar)
                    i = i + 1
                Loop
                If one = blank Then
                    Do While Asc(GetChar(moreChar, i)) <= 32 And i < Len(moreChar)
                        i = i + 1
                    Loop
                    Anfang = i
                    Do While Asc(GetChar(moreChar, i)) > 32 And i < Len(moreChar)
                        i = i + 1
                    Loop
                    ' When the scan reaches the last character it is still part of the word, so
                    ' the end moves one past it: "ab cd ef" with one = 3 gives start 7, end 9 and
                    ' "ef".
                    If i = Len(moreChar) Then i = i + 1
                    Ende = i
                    word = Mid(moreChar, Anfang, Ende - Anfang)
                    Exit For
                End If
            End If
        Next
        Return word
    End Function

    ''' <summary>
    ''' Makes a value fit inside a double-quoted XML attribute on one line: SecurityElement.Escape
    ''' turns &amp;, &lt;, &gt;, " and ' into entities, and CR and LF become numeric references.
    ''' Nothing becomes "". Example: Tom &amp; "Jerry" becomes Tom &amp;amp;
    ''' &amp;quot;Jerry&amp;quot;.
    ''' </summary>
    Private Function AttributeText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        ' Keeping line breaks out matters because AskRecStart, AskRecStart_spez and timelistM read
        ' the timer list one line per entry.
        Return System.Security.SecurityElement.Escape(value).Replace(vbCr, "&#13;").Replace(vbLf, "&#10;")
    End Function

    ''' <summary>
    ''' Builds one self-closing TimerEntry element on a single line from the command-line arguments
    ''' and the configuration fields, for timelist to insert into the timer list. Start time and
    ''' channel come from the arguments, while shutdown mode, record format and recording folder
    ''' come from PARAMETER0, PARAMETER1 and PATH3.
    ''' </summary>
    Private Function Para() As String
        'Programm: zwischen doppelten Hochkommata: macht normales Hochkomma
        Dim recordChannel As String
        Dim record As String
        Dim recordLen As String
        Dim recordChannelKey As Object
        Dim recordsr As Object
        Dim recordTitle As Object
        Dim recordText As Object
        Dim recordTU As Object
        Dim pro As Object
        Dim recordRa As Object
        Dim recordBU As String
        Dim recordSu As Object
        Dim recordMo As Object
        Dim recordTue As Object
        Dim recordWe As Object
        Dim recordTh As Object
        Dim recordFr As Object
        Dim recordSa As Object
        Dim recordUI As String
        Dim recordLg As Object
        Dim recordLg2 As Object
        Dim recordPreRec As Object
        Dim recordPostRec As Object
        Dim recordSH As Object
        Dim recordZu As Object
        Dim recordTR As Object
        Dim recordTileSize As Object
        Dim recordTi As Object
        Dim recordRF As Object
        Dim recordAu As String
        Dim recordAC3 As Object
        Dim recordSubtitle As Object
        Dim recordRad As Object

        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String
        ' Arguments are positional: 0 title, 1 station, 2 file base name, 3 duration in seconds, 4
        ' to 8 hour, minute, day, month and year of the start, 9 timer id, 10 user name.
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)
        ' CDate reads the text as day.month.year only under a culture that uses that order; the
        ' seconds are fixed at zero.
        Dim f As Date = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        ' The local start is converted to UTC before its parts are stored, so 20:15 local in a
        ' zone one hour ahead of UTC is written as 19:15, and a start shortly after local midnight
        ' can move to the previous day.
        f = f.ToUniversalTime

        recordDay = f.Day
        recordMonth = f.Month
        recordYear = f.Year
        recordHour = f.Hour
        recordMin = f.Minute

        recordChannel = ""
        recordChannelKey = ""
        recordsr = ""
        recordTitle = ""
        recordText = ""
        recordTU = ""
        pro = ""
        recordRa = ""

        recordBU = My.Application.CommandLineArgs(2) & ".mpg"
        record = "      <TimerEntry"

        ' PATH8 selects the channel list section: "0" DVB-T, "1" satellite, "2" DVB-C, "3" analog.
        ' Any other value leaves channel, key, title and timer id empty. Each station call reads
        ' the channel file again, so it is read twice per entry.
        If PATH8 = "0" Then
            recordChannel = stationDVBT(My.Application.CommandLineArgs(1))(1)
            recordsr = "0"
            recordChannelKey = stationDVBT(My.Application.CommandLineArgs(1))(0)
            recordTitle = My.Application.CommandLineArgs(0)
            recordText = "Beschreibung der Sendung"
            recordTU = My.Application.CommandLineArgs(9)
            pro = "1"
            recordRa = "4"
        ElseIf PATH8 = "3" Then
            recordChannel = stationAnalog(My.Application.CommandLineArgs(1))(1)
            recordsr = "0"
            recordChannelKey = stationAnalog(My.Application.CommandLineArgs(1))(0)
            recordTitle = My.Application.CommandLineArgs(0)
            recordText = "Beschreibung der Sendung"
            recordTU = My.Application.CommandLineArgs(9)
            pro = "1"
            recordRa = "4"
        ElseIf PATH8 = "2" Then
            recordChannel = stationDVBC(My.Application.CommandLineArgs(1))(1)
            recordsr = "0"
            recordChannelKey = stationDVBC(My.Application.CommandLineArgs(1))(0)
            recordTitle = My.Application.CommandLineArgs(0)
            recordText = "Beschreibung der Sendung"
            recordTU = My.Application.CommandLineArgs(9)
            pro = "1"
            recordRa = "4"
        ElseIf PATH8 = "1" Then
            recordChannel = stationSat(My.Application.CommandLineArgs(1))(1)
            recordsr = "0"
            recordChannelKey = stationSat(My.Application.CommandLineArgs(1))(0)
            recordTitle = My.Application.CommandLineArgs(0)
            recordText = "Beschreibung der Sendung"
            recordTU = My.Application.CommandLineArgs(9)
            pro = "1"
            recordRa = "4"
        End If
        recordLen = My.Application.CommandLineArgs(3)

        recordSu = "0"
        recordMo = "0"
        recordTue = "0"
        recordWe = "0"
        recordTh = "0"
        recordFr = "0"
        recordSa = "0"
        recordUI = My.Application.CommandLineArgs(10)
        recordLg = "1031"
        recordLg2 = "2057"
        recordPreRec = "0"
        recordPostRec = "0"
        recordSH = PARAMETER0
        recordZu = PATH3
        recordTR = "2000"
        recordTileSize = "4000"
        recordTi = "0"
        recordRF = "1"
        recordAu = "2"
        recordAC3 = "1"
        recordSubtitle = "1"
        recordRad = "2"
        ' Durations above 1800 seconds are reported and then capped: an argument of 5400 is
        ' written as DurationSecs 1800, while 1200 stays 1200. A non-numeric argument makes CInt
        ' throw.
        If CInt(My.Application.CommandLineArgs(3)) > 1800 Then
            MsgBox("Aufnahme überschreitet Maximalaufnahmezeit der Demoversion!" & vbLf & "Setze Wert auf 30 Minuten.")
        End If
        recordLen = CStr(Math.Min(1800, CInt(My.Application.CommandLineArgs(3))))
        ' StartMonthUTC is written zero-based: March is stored as 2. AskRecStart adds one back
        ' when it reads entries.
        record = record & " Channel=" & Chr(34) & recordChannel & Chr(34) & " StartYearUTC=" & Chr(34) & recordYear & Chr(34) & " StartMonthUTC=" & Chr(34) & recordMonth - 1 & Chr(34) & " StartDayUTC=" & Chr(34) & recordDay & Chr(34) & " StartHourUTC=" & Chr(34) & recordHour & Chr(34) & " StartMinuteUTC=" & Chr(34) & recordMin & Chr(34) & " StartSecondUTC=" & Chr(34) & recordsr & Chr(34)
        ' Title, TimerUid and UserName come straight from arguments and pass through
        ' AttributeText, so quotes, ampersands or line breaks in them are written as references
        ' and the entry stays on one line.
        record = record & " ChannelKey=" & Chr(34) & recordChannelKey & Chr(34) & " Title=" & Chr(34) & AttributeText(recordTitle) & Chr(34) & " Text=" & Chr(34) & recordText & Chr(34) & " TimerUid=" & Chr(34) & AttributeText(recordTU) & Chr(34) & " Status=" & Chr(34) & pro & Chr(34) & " Flags=" & Chr(34) & recordRa & Chr(34)
        record = record & " Shutdown=" & Chr(34) & PARAMETER0 & Chr(34) & " DurationSecs=" & Chr(34) & recordLen & Chr(34) & " Sunday=" & Chr(34) & recordSu & Chr(34) & " Monday=" & Chr(34) & recordMo & Chr(34) & " Tuesday=" & Chr(34) & recordTue & Chr(34) & " Wednesday=" & Chr(34) & recordWe & Chr(34) & " Thursday=" & Chr(34) & recordTh & Chr(34) & " Friday=" & Chr(34) & recordFr & Chr(34) & " Saturday=" & Chr(34) & recordSa & Chr(34)
        record = record & " UserName=" & Chr(34) & AttributeText(recordUI) & Chr(34) & " Stream_language_1=" & Chr(34) & recordLg & Chr(34) & " Stream_language_2=" & Chr(34) & recordLg2 & Chr(34) & " PreRecTime=" & Chr(34) & recordPreRec & Chr(34) & " PostRecTime=" & Chr(34) & recordPostRec & Chr(34) & " ShutdownMode=" & Chr(34) & recordSH & Chr(34)
        record = record & " RecordingDir=" & Chr(34) & recordZu & Chr(34) & " TimeShiftSize=" & Chr(34) & recordTR & Chr(34) & " TileSize=" & Chr(34) & recordTileSize & Chr(34) & " EnableTiling=" & Chr(34) & recordTi & Chr(34) & " EnableTsRemoval=" & Chr(34) & recordRF & Chr(34)
        record = record & " TvRecFormat=" & Chr(34) & PARAMETER1 & Chr(34) & " TvRecAudio=" & Chr(34) & recordAu & Chr(34) & " TvRecAC3=" & Chr(34) & recordAC3 & Chr(34) & " TvRecTTX=" & Chr(34) & "1" & Chr(34) & " TvRecSubtitle=" & Chr(34) & recordSubtitle & Chr(34) & " RadioRecFormat=" & Chr(34) & recordRad & Chr(34)
        ' The attribute order matters to the readers: AskRecStart cuts values between the names
        ' StartYearUTC to StartSecondUTC and between DurationSecs and Sunday, and timelistM cuts
        ' the title between Title and Text.
        record = record & "/>"
        Return record
    End Function

    ''' <summary>
    ''' Checks the requested recording against the entries already in the timer list and ends the
    ''' program with a message when the times collide. When the list has no entry, or no collision
    ''' is found, and PATH7 is "nein", it writes the entry and registers the tasks at once and ends;
    ''' otherwise it returns and the form stays open for the user's choice.
    ''' </summary>
    Private Sub AskRecStart()
        Dim a As Object
        Dim line As Object
        Dim dur As String
        Dim Anfang As Integer
        Dim c As Object
        Dim answer As MsgBoxResult
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String

        dur = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        ' The request is read from arguments 3 to 8 and converted to UTC, so it can be compared
        ' with the UTC fields stored in the list; timednowplusdur is its end.
        Dim timednow As Date = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        Dim Programmierung As Boolean = False
        timednow = timednow.ToUniversalTime()
        Dim timednowplusdur As Date = timednow.AddSeconds(CLng(dur))
        c = 0
        Anfang = 0
        Dim datum As Date
        Dim checkDat As Date
        checkDat = "13.06.2007 20:51:00" 'Prüfungszeitraum
        datum = "13.06.2007 20:55:00" 'Aufnahme endet
        Dim span As TimeSpan
        span = New TimeSpan(0, 2, 0, 0)

        Dim entryDay As String
        Dim entryMonth As Object
        Dim entryYear As Object
        Dim entryHour As Object
        Dim entryMinute As Object
        Dim entrySeconds As Object
        Dim entryDuration As Object

        entryDay = ""
        entryMonth = ""
        entryYear = ""
        entryHour = ""
        entryMinute = ""
        entrySeconds = ":00"
        entryDuration = ""
        line = ""

        a = PATH1


        ' A missing list is created as a five-line skeleton whose opening TimerEntries tag is the
        ' third line, the position timelist relies on when it inserts an entry.
        If Not System.IO.File.Exists(a) Then
            Dim path8 As System.IO.StreamWriter
            path8 = System.IO.File.CreateText(a)
            path8.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>")
            path8.WriteLine("<Timerlist>")
            path8.WriteLine("            <TimerEntries>")
            path8.WriteLine("            </TimerEntries>")
            path8.WriteLine("</Timerlist>")
            path8.Flush()
            path8.Close()
        End If
        Dim path As System.IO.StreamReader
        path = New System.IO.StreamReader(System.IO.File.OpenRead(a))
        ' Skips to the first line naming TimerEntries, which must exist, and then reads the line
        ' after it; an entry element there means the list has entries.
        Do While InStr(line, "TimerEntries", CompareMethod.Text) = 0
            line = path.ReadLine
        Loop
        line = path.ReadLine
        If InStr(line, "<TimerEntry ", CompareMethod.Text) = 0 Then 'keine Einträge, daher nichts tun
            path.Close()
            'Programmierung bei keinem Eintrag
            If UCase(PATH7) = UCase("nein") Then
                timelist()
                scheduler()
                End
            End If
        Else
            'Wenn Eintrag
            If UCase(PATH9) = UCase("Single") Then
                ' Only in the "Single" mode are the existing entries compared; other modes skip
                ' the check and go straight to the PATH7 switch below.
                Do While path.Peek() <> -1
                    If InStr(line, "</TimerEntries>", CompareMethod.Text) Then Exit Do
                    ' Each offset is the attribute name length plus two for =" (StartYearUTC is 12
                    ' characters, so +14 lands on the value), and c - Anfang - 2 drops the closing
                    ' quote and the blank before the next name. The attributes must therefore
                    ' stand in the order Para writes them.
                    Anfang = InStr(line, "StartYearUTC", CompareMethod.Text) + 14
                    c = InStr(line, "StartMonthUTC", CompareMethod.Text)
                    entryYear = Mid(line, Anfang, c - Anfang - 2)
                    Anfang = InStr(line, "StartMonthUTC", CompareMethod.Text) + 15
                    c = InStr(line, "StartDayUTC", CompareMethod.Text)
                    ' The stored month is zero-based, so one is added back; Mid returns text and
                    ' the + with a number yields the numeric month.
                    entryMonth = Mid(line, Anfang, c - Anfang - 2) + 1
                    Anfang = InStr(line, "StartDayUTC", CompareMethod.Text) + 13
                    c = InStr(line, "StartHourUTC", CompareMethod.Text)
                    entryDay = Mid(line, Anfang, c - Anfang - 2)
                    Anfang = InStr(line, "StartHourUTC", CompareMethod.Text) + 14
                    c = InStr(line, "StartMinuteUTC", CompareMethod.Text)
                    entryHour = Mid(line, Anfang, c - Anfang - 2)
                    Anfang = InStr(line, "StartMinuteUTC", CompareMethod.Text) + 16
                    c = InStr(line, "StartSecondUTC", CompareMethod.Text)
                    entryMinute = Mid(line, Anfang, c - Anfang - 2)
                    ' The duration ends right before the quote of the following Sunday attribute,
                    ' so no extra two characters are dropped here.
                    Anfang = InStr(line, "DurationSecs", CompareMethod.Text) + 14
                    c = InStr(line, """ Sunday=", CompareMethod.Text)
                    entryDuration = Mid(line, Anfang, c - Anfang)

                    ' The day.month.year order again needs a culture that parses it that way.
                    ' Seconds are always zero here, as StartSecondUTC is not read.
                    checkDat = DateTime.Parse(entryDay & "." & entryMonth & "." & entryYear & " " & entryHour & ":" & entryMinute & entrySeconds)
                    datum = checkDat.AddSeconds(entryDuration)

                    ' Three collision cases, all inclusive at the borders. With an existing entry
                    ' from 19:00 for 3600 s: a new start at 19:30 is caught by the first test;
                    ' 18:30 for 3600 s ends at 19:30 and is caught by the second; 18:00 for 10800
                    ' s encloses the entry and is caught by the third. Each case closes the file
                    ' and ends the program.
                    If checkDat <= timednow And datum >= timednow Then
                        MsgBox("Achtung: Die Zeitangabe (Anfangszeit) überschneidet sich mit bereits" & vbLf & "programmierten Aufnahmen. Bitte programmieren Sie erneut!" & vbLf & "Bitte denken Sie daran, je nach Voreinstellung in THC, dass" & vbLf & "der Aufnahmevorlauf in der Grundeinstellung 5 Minuten beträgt. Dazu kommt" & vbLf & "noch eine Überschneidungsminute. Berücksichtigen Sie daher 6 Minuten plus" & vbLf & "der geplanten Zeit. Auch der Aufnahmenachlauf sollte beachtet oder korrigiert" & vbLf & "werden. THC wird solche Aufnahmen mit Überschneidungen nicht starten.")
                        path.Close()
                        End
                    ElseIf checkDat <= timednowplusdur And datum >= timednowplusdur Then
                        MsgBox("Achtung: Die Zeitangabe Endzeit) überschneidet sich mit bereits" & vbLf & "programmierten Aufnahmen. Bitte programmieren Sie erneut!" & vbLf & "Bitte denken Sie daran, je nach Voreinstellung in THC, dass" & vbLf & "der Aufnahmevorlauf in der Grundeinstellung 5 Minuten beträgt. Dazu kommt" & vbLf & "noch eine Überschneidungsminute. Berücksichtigen Sie daher 6 Minuten plus" & vbLf & "der geplanten Zeit. Auch der Aufnahmenachlauf sollte beachtet oder korrigiert" & vbLf & "werden. THC wird solche Aufnahmen mit Überschneidungen nicht starten.")
                        path.Close()
                        End
                    ElseIf checkDat <= timednowplusdur And checkDat >= timednow Then
                        MsgBox("Achtung: Die Zeitangabe (Dauer der Aufnahme) überschneidet sich mit bereits programmierten" & vbLf & "Aufnahmen. Bitte programmieren Sie erneut!")
                        path.Close()
                        End

                    End If

                    If checkDat < Now() And datum > Now() And checkDat = CDate("13.06.2000 20:55:00") Then 'entweder schon in der Vergangenheit Anfangszeit==jetzt
                        If answer = 101 Then
                            span = datum.Subtract(DateTime.Now)
                            Timer1.Interval = (span.TotalSeconds + 40) * 1000
                            Timer1.Enabled = True
                            Label1.Text = "Eintrag Timeraufnahme für TerratecHT"
                            Label2.Text = "Aufnahme läuft! Überschneidung:" & vbLf & "Aufnahme (Record) endet:" & datum & vbLf & vbLf _
                             & "Programmiere Eintrag am/um:" & datum.AddSeconds(40)
                            Programmierung = True
                            Exit Do
                        End If
                    End If
                    line = path.ReadLine
                Loop

            End If
            ' Reached when the list has entries but none collides, or when the mode is not
            ' "Single"; the same PATH7 switch then decides whether to write at once.
            path.Close()
            If UCase(PATH7) = UCase("nein") Then
                timelist()
                scheduler()
                End
            End If
        End If
    End Sub 'vom Multielement
    ''' <summary>
    ''' A variant of AskRecStart that compares the request without UTC conversion and reads the list
    ''' through an XmlReader. It writes and schedules at once when the list is empty, and ends the
    ''' program afterwards unless a pending timer was set.
    ''' </summary>
    Private Sub AskRecStart_spez()
        Dim a As Object
        Dim line As Object
        Dim dur As String
        Dim Anfang As Integer
        Dim c As Object
        Dim answer As MsgBoxResult
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String

        dur = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        ' Unlike AskRecStart, the start is kept in local time; the stored entries are shifted by
        ' one hour instead, further down.
        Dim timednow As Date = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        Dim Programmierung As Boolean = False
        Dim timednowplusdur As Date = timednow.AddSeconds(CLng(dur))
        c = 0
        Anfang = 0
        Dim datum As Date
        Dim checkDat As Date
        checkDat = "13.06.2007 20:51:00" 'Prüfungszeitraum
        datum = "13.06.2007 20:55:00" 'Aufnahme endet
        Dim span As TimeSpan
        span = New TimeSpan(0, 2, 0, 0)

        Dim entryDay As String
        Dim entryMonth As Object
        Dim entryYear As Object
        Dim entryHour As Object
        Dim entryMinute As Object
        Dim entrySeconds As Object
        Dim entryDuration As Object

        entryDay = ""
        entryMonth = ""
        entryYear = ""
        entryHour = ""
        entryMinute = ""
        entrySeconds = ":00"
        entryDuration = ""
        line = ""

        a = PATH1


        If Not System.IO.File.Exists(a) Then
            Dim path8 As System.IO.StreamWriter
            path8 = System.IO.File.CreateText(a)
            path8.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>")
            path8.WriteLine("<Timerlist>")
            path8.WriteLine("            <TimerEntries>")
            path8.WriteLine("            </TimerEntries>")
            path8.WriteLine("</Timerlist>")
            path8.Flush()
            path8.Close()
        End If
        Dim path As System.IO.StreamReader
        path = New System.IO.StreamReader(System.IO.File.OpenRead(a))
        Do While InStr(line, "TimerEntries", CompareMethod.Text) = 0
            line = path.ReadLine
        Loop
        line = path.ReadLine
        ' With no entry in the list, the entry is written and the tasks registered without any
        ' comparison, independent of PATH7.
        If InStr(line, "<TimerEntry ", CompareMethod.Text) = 0 Then 'keine Einträge, daher nichts tun
            path.Close()
            'Programmierung bei keinem Eintrag
            timelist()
            scheduler()
            End
        End If
        path.Close()

        Dim objXmlTextReader As XmlReader

        ' Setting XmlResolver to Nothing keeps the reader from fetching any external DTD or entity
        ' while it walks the list.
        objXmlTextReader = New XmlTextReader(PATH1) With {.XmlResolver = Nothing}

        With objXmlTextReader
            While .Read()
                Select Case .NodeType
                    ' A message box is shown for every element the reader meets, before its
                    ' attributes are visited.
                    Case XmlNodeType.Element : MsgBox("Es folgt ein Element vom Typ " & .Name)
                        If .AttributeCount > 0 Then
                            While .MoveToNextAttribute()

                                Anfang = InStr(line, "StartYearUTC", CompareMethod.Text) + 14
                                c = InStr(line, "StartMonthUTC", CompareMethod.Text)
                                entryYear = Mid(line, Anfang, c - Anfang - 2)
                                Anfang = InStr(line, "StartMonthUTC", CompareMethod.Text) + 15
                                c = InStr(line, "StartDayUTC", CompareMethod.Text)
                                entryMonth = Mid(line, Anfang, c - Anfang - 2) + 1
                                Anfang = InStr(line, "StartDayUTC", CompareMethod.Text) + 13
                                c = InStr(line, "StartHourUTC", CompareMethod.Text)
                                entryDay = Mid(line, Anfang, c - Anfang - 2)
                                Anfang = InStr(line, "StartHourUTC", CompareMethod.Text) + 14
                                c = InStr(line, "StartMinuteUTC", CompareMethod.Text)
                                entryHour = Mid(line, Anfang, c - Anfang - 2)
                                Anfang = InStr(line, "StartMinuteUTC", CompareMethod.Text) + 16
                                c = InStr(line, "StartSecondUTC", CompareMethod.Text)
                                entryMinute = Mid(line, Anfang, c - Anfang - 2)
                                Anfang = InStr(line, "DurationSecs", CompareMethod.Text) + 14
                                c = InStr(line, """ Sunday=", CompareMethod.Text)
                                entryDuration = Mid(line, Anfang, c - Anfang)

                                checkDat = DateTime.Parse(entryDay & "." & entryMonth & "." & entryYear & " " & entryHour & ":" & entryMinute & entrySeconds)
                                ' The stored start is moved one hour later before comparing, so a
                                ' stored 19:00 is compared as 20:00.
                                checkDat = checkDat.AddHours(1)
                                datum = checkDat.AddSeconds(entryDuration)

                                ' These tests are strict, so touching borders do not count:
                                ' against an entry from 19:00 to 20:00, a new recording starting
                                ' at exactly 20:00 passes.
                                If checkDat < timednow And datum > timednow Then
                                    MsgBox("Achtung: Die Zeitangabe (Anfangszeit) überschneidet sich mit bereits programmierten" & vbLf & "Aufnahmen. Bitte programmieren Sie erneut!")
                                    End
                                ElseIf checkDat < timednowplusdur And datum > timednowplusdur Then
                                    MsgBox("Achtung: Die Zeitangabe (Dauer der Aufnahme) überschneidet sich mit bereits programmierten" & vbLf & "Aufnahmen. Bitte programmieren Sie erneut!")
                                    End
                                End If

                                If checkDat < Now() And datum > Now() And checkDat = CDate("13.06.2000 20:55:00") Then 'entweder schon in der Vergangenheit Anfangszeit==jetzt
                                    ' OK defers the new entry until the running recording has
                                    ' ended; Cancel ends the program.
                                    answer = MsgBox("Achtung! Zur Zeit nimmt die TV Karte auf:" & vbLf & "Soll der Eintrag nach Beendigung der" & vbLf & "Aufnahme vorgenommen werden?" & vbLf & vbLf & "Momentane Aufnahme startete:" & vbLf & checkDat & vbLf & "Momentane Aufnahme endet:" & vbLf & datum, MsgBoxStyle.OkCancel)
                                    If answer = MsgBoxResult.Ok Then
                                        span = datum.Subtract(DateTime.Now)
                                        ' The timer fires 40 seconds after the running recording
                                        ' ends: with 600 seconds left the interval is 640 seconds,
                                        ' set as 640000 milliseconds.
                                        Timer1.Interval = (span.TotalSeconds + 40) * 1000
                                        Timer1.Enabled = True
                                        Label1.Text = "Eintrag Timeraufnahme für TerratecHT"
                                        Label2.Text = "Aufnahme läuft! Überschneidung:" & vbLf & "Aufnahme (Record) endet:" & datum & vbLf & vbLf _
                                         & "Programmiere Eintrag am/um:" & datum.AddSeconds(40)
                                        Programmierung = True
                                        Exit While
                                    Else
                                        End
                                    End If
                                End If
                            End While
                        End If
                End Select
            End While
            .Close()
        End With

        ' Written whether or not a timer was set; when Programmierung is True the program stays
        ' open so Timer1 can act later.
        timelist()
        scheduler()
        If Not Programmierung Then
            End
        End If
    End Sub 'vom Multielement in Timerliste

    ''' <summary>
    ''' Inserts the entry built by Para into the timer list as the first entry, after saving the
    ''' previous list to the backup path PATH2. It is the common write step for the immediate path,
    ''' Button1, closing the form and Timer1.
    ''' </summary>
    Private Sub timelist()
        Dim i As Integer
        Dim line As String = ""
        Dim line2 As Object = ""
        i = 0

        ' The old backup is deleted first because CopyFile does not overwrite an existing target.
        If System.IO.File.Exists(PATH2) Then
            My.Computer.FileSystem.DeleteFile(PATH2)
        End If

        If Not System.IO.File.Exists(PATH1) Then
            Dim path7 As System.IO.StreamWriter
            path7 = System.IO.File.CreateText(PATH1)
            path7.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>")
            path7.WriteLine("<Timerlist>")
            path7.WriteLine("            <TimerEntries>")
            path7.WriteLine("            </TimerEntries>")
            path7.WriteLine("</Timerlist>")
            path7.Flush()
            path7.Close()
        End If

        ' The backup holds the list as it was before this entry, and timelistM replaces it in the
        ' same way before each deletion.
        My.Computer.FileSystem.CopyFile(PATH1, PATH2)


        Dim path As System.IO.StreamReader
        path = New System.IO.StreamReader(System.IO.File.OpenRead(PATH1))
        ' When the counter reaches 3, Para's entry is added without reading a line, so the fourth
        ' original line is read in the next pass; with the skeleton, the entry lands between the
        ' opening and closing TimerEntries tags. A list of three lines or fewer ends the loop
        ' before the insert, and no entry is added.
        Do While path.Peek() <> -1
            If i <> 3 Then
                line = line & path.ReadLine() & vbLf
            ElseIf i = 3 Then
                line = line & Para() & vbLf
            Else
                line2 = path.ReadLine()
            End If

            i = i + 1
        Loop
        path.Close()

        ' The whole list is rewritten with LF line ends; the original is kept only in the backup.
        My.Computer.FileSystem.WriteAllText(PATH1, line, False)

    End Sub 'vom Aufnahmestart in Timerliste eintragen vor allem 3.Zeile "<TimerEntries>"
    ''' <summary>
    ''' Removes every entry whose Title matches argument 0, after saving the list to PATH2.
    ''' Form1_Load calls it when argument 1 is "DeleteEntry", and the program ends right after.
    ''' </summary>
    Private Sub timelistM()
        Dim i As Integer
        ' The output starts with a fresh XML declaration, and the original first line is skipped
        ' by the i > 0 test below, so the declaration is not doubled.
        Dim line As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>" & vbLf
        Dim title As Object = ""
        Dim line2 As Object = ""
        i = 0
        Dim Anfang As Object = 0
        Dim ende As Object = 0

        If System.IO.File.Exists(PATH2) Then
            My.Computer.FileSystem.DeleteFile(PATH2)
        End If

        ' A missing list only shows a message; the old backup has already been deleted at that
        ' point.
        If Not System.IO.File.Exists(PATH1) Then
            MsgBox("Timerlist nicht existent.")
            Exit Sub
        End If

        My.Computer.FileSystem.CopyFile(PATH1, PATH2)
        Dim path As System.IO.StreamReader
        path = New System.IO.StreamReader(System.IO.File.OpenRead(PATH1))

        Do While path.Peek() <> -1
            line2 = path.ReadLine()
            ' '" Title="' is 9 characters, so +9 lands on the value, which ends before '" Text='.
            ' Argument 0 is escaped the same way Para wrote it, so a title A & B matches the
            ' stored A &amp; B. With an empty title argument, every line whose title is still
            ' empty matches as well and is dropped.
            If i >= 3 And InStr(line2, """ Title=", CompareMethod.Text) Then
                Anfang = InStr(line2, """ Title=", CompareMethod.Text) + 9
                ende = InStr(line2, """ Text=", CompareMethod.Text)
                title = Mid(line2, Anfang, ende - Anfang)
            End If
            ' A matching entry line is left out, so the next line, another entry of the same title
            ' too, is checked in its own turn.
            If AttributeText(My.Application.CommandLineArgs(0)) = title Then
                title = ""
                i = i + 1
                Continue Do
            ElseIf line2 = "</TimerEntries>" And i = 3 Then
                ' Reached only when the fourth line is exactly the closing tag with no
                ' indentation; the line is kept and a message reports that nothing was planned.
                line = (line & line2 & vbLf)
                MsgBox("Keine Aufnahme geplant!" & line2)
                i = i + 1
                Continue Do
            End If
            ' title is reset after each appended line so a matched title does not carry over.
            If i > 0 Then
                line = (line & line2 & vbLf)
                title = ""
            End If
            i = i + 1
        Loop
        path.Close()

        My.Computer.FileSystem.WriteAllText(PATH1, line, False)

    End Sub 'erase Rec Timer Entry from timerlist

    ''' <summary>
    ''' This registers one task through the Task Scheduler 2.0 COM interface, bound late. XmlTimeSt
    ''' is the start as yyyy-MM-ddTHH:mm:ss, laenge a duration in seconds, prog the quoted
    ''' executable and name the task name. withArguments adds the recorder arguments.
    ''' </summary>
    Private Sub setScheduler(ByVal XmlTimeSt As String, ByVal laenge As String, ByVal prog As String, ByVal name As String, ByVal withArguments As Boolean)
        ' Access the Task Scheduler
        Dim sc As Object = CreateObject("Schedule.Service")
        ' Connects to the Task Scheduler service of the local computer with the current user.
        sc.Connect()
        ' Get the root task folder where the task will be registered
        Dim taskFolder As Object
        ' PATH5 is compared with a folder name here; scheduler_old can put quotes around PATH5,
        ' after which this test no longer matches and the root folder is used.
        If PATH5 = "TerraTec" Then
            taskFolder = sc.GetFolder("\TerraTec")
        Else
            taskFolder = sc.GetFolder("\")
        End If
        ' Create a new task definition
        Dim newTask As Object = sc.NewTask(0)
        ' Define task registration information
        Dim regInfo As Object = newTask.RegistrationInfo
        regInfo.Description = "Starte THC Timeraufnahme"
        regInfo.Author = "TerraHCHT"
        ' Define task principal
        Dim principal As Object = newTask.Principal
        principal.LogonType = 3 'der aktuell angemeldete Benutzer
        ' Get a handle to the settings information for the task
        Dim taskSetting As Object = newTask.Settings
        taskSetting.Enabled = True
        taskSetting.StartWhenAvailable = True
        taskSetting.Hidden = False
        ' WakeToRun lets the task wake the computer, and StartWhenAvailable lets a missed start
        ' run as soon as possible afterwards.
        taskSetting.WakeToRun = True

        ' Get the trigger collection to insert the time trigger into
        Dim triggerCollection As Object = newTask.Triggers
        ' Add a time trigger to the task
        Dim endTrig As Object = triggerCollection.Create(1)
        Dim endTim As Object
        Dim endStamp As String
        Dim dateiTime As Date

        endStamp = XmlTimeSt
        ' The start boundary is the given time plus 30 seconds, and the end boundary is the given
        ' time plus laenge seconds: 20:13:00 with 3600 gives 20:13:30 and 21:13:00.
        endTim = DateAdd("s", 30, CDate(XmlTimeSt)) 'string datumzeit converted and thirty seconds overlaped
        dateiTime = DateAdd("s", CDbl(laenge), CDate(endStamp)) 'end datum, als date, hinzufügen von länge

        ' CStr writes the date in the current culture, and the Mid calls below assume the form
        ' dd.MM.yyyy HH:mm:ss, which becomes dd.MM.yyyyTHH:mm:ss after the blank is replaced.
        XmlTimeSt = CStr(endTim).Replace(" ", "T")
        endStamp = CStr(dateiTime).Replace(" ", "T")
        ' CStr leaves out the time of day when it is midnight, giving only the 10-character date,
        ' so the end time is completed with T00:00:00 to keep the 19-character layout.
        If endStamp.Length <> 19 Then endStamp = endStamp + "T00:00:00"
        ' Reorders dd.MM.yyyyTHH:mm:ss into yyyy-MM-ddTHH:mm:ss: characters 7 to 10 give the year,
        ' 4 and 5 the month, 1 and 2 the day, and from 11 the T with the time.
        XmlTimeSt = Mid(XmlTimeSt, 7, 4) & "-" & Mid(XmlTimeSt, 4, 2) & "-" & Mid(XmlTimeSt, 1, 2) & Mid(XmlTimeSt, 11, 9)
        endStamp = Mid(endStamp, 7, 4) & "-" & Mid(endStamp, 4, 2) & "-" & Mid(endStamp, 1, 2) & Mid(endStamp, 11, 9)


        endTrig.StartBoundary = XmlTimeSt       'Zuerst: Anfangsdatum, dann wird Enddatum eingetragen 
        endTrig.EndBoundary = endStamp

        endTrig.Id = "TimeTriggerId"
        endTrig.Enabled = True
        ' Add an action to the task
        Dim execObject As Object = newTask.Actions.Create(0)
        ' prog arrives already quoted by the caller, so a program folder with blanks stays one
        ' path.
        execObject.Path = prog
        If withArguments Then
            execObject.Arguments = "-scheduler -silent"
        End If
        ' The task is registered under name in the folder chosen above, with the logon type set
        ' earlier.
        taskFolder.RegisterTaskDefinition( _
           name, newTask, 6, , , 3)

    End Sub 'neue Setscheduler mit Win Vista

    ''' <summary>
    ''' Registers the wake and recorder jobs through external command-line tools instead of the COM
    ''' interface. On Windows NT systems it runs PATH5 with /SAJ style job arguments; elsewhere it
    ''' runs schtasks with /create. As in scheduler, it skips registration when the last task file
    ''' found carries this recording's start time.
    ''' </summary>
    Private Sub scheduler_old()
        Dim i As Integer
        Dim oecal As System.Globalization.Calendar()
        Dim os As String = ""
        oecal = New System.Globalization.Calendar() _
        {New System.Globalization.GregorianCalendar()}
        Dim scheduletimer As String

        scheduletimer = " -c" & My.Application.CommandLineArgs(1)

        Dim recordBU As String
        Dim recordDur As String
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String

        recordBU = My.Application.CommandLineArgs(2) & ".mpg"
        recordDur = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        Dim Wd1 As String
        Dim datestart As String
        Dim datestoprec As Date
        Dim datestartRec As Date
        Dim checkDat As Date
        Dim item As String
        Dim arg As String
        Dim language As String
        Dim scheduleCleaner As String
        arg = My.Application.CommandLineArgs(10)
        language = ""
        Dim datu(14) As String
        i = 0
        ' All arguments are copied into a 15-slot array. With fewer than twelve arguments datu(11)
        ' stays Nothing, which compares equal to "", so language is empty; more than fifteen
        ' arguments raise an index error.
        For Each item In My.Application.CommandLineArgs
            datu(i) = item
            i = i + 1
        Next item
        language = IIf(datu(11) = "", "", datu(11))

        Wd1 = ""
        datestart = ""
        datestartRec = CDate("01.01.2000 12:00:00")
        datestoprec = CDate("01.01.2000 12:00:00")
        checkDat = CDate("01.01.2000 12:00:00")

        'Angaben für das Schreiben der Funktion SchedulerStartUp:
        Dim scheduleRecordername As String
        Dim scheduleWakename As String
        Dim datumteil As Object
        Dim datumteil2 As Object


        scheduleRecordername = "THCScheduledTask" & recordYear & "-" & recordMonth.PadLeft(2, "0"c) & "-" & recordDay.PadLeft(2, "0"c) & "-" & recordHour.PadLeft(2, "0"c) & "-" & recordMin.PadLeft(2, "0"c)
        checkDat = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        ' The wake job starts two minutes before the recording: a start at 20:15 gives 20:13, and
        ' one at 00:01 gives 23:59 of the previous day, so every date part of the wake name comes
        ' from checkDat.
        checkDat = checkDat.Subtract(New TimeSpan(0, 2, 0))

        Dim datumteil1 As String = "THCScheduledTask" & checkDat.Year & "-"
        datumteil = datumteil1 & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "-"
        datumteil2 = datumteil & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "-"
        datumteil = datumteil2 & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & "-"
        scheduleWakename = datumteil & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute)
        'Datumsvergleich von älterem und neuerem Datum von beiden Versionen bei Schnellerwachen
        Dim scheduleCleanerYear As String = ""
        Dim scheduleCleanerMonth As Object = ""
        Dim scheduleCleanerDay As Object = ""
        Dim scheduleCleanerHour As Object = ""
        Dim scheduleCleanerMinute As Object = ""
        For Each scheduleCleaner In My.Computer.FileSystem.GetFiles(PATH6, FileIO.SearchOption.SearchTopLevelOnly, "THCScheduledTask*")
            ' These positions are counted on the full path, so they fit only when folder and
            ' separator take exactly 17 characters: 34 - 17 = 17 puts the year right after the
            ' 16-character task prefix.
            scheduleCleanerYear = Mid(scheduleCleaner, 34, 4)
            scheduleCleanerMonth = Mid(scheduleCleaner, 39, 2)
            scheduleCleanerDay = Mid(scheduleCleaner, 42, 2)
            scheduleCleanerHour = Mid(scheduleCleaner, 45, 2)
            scheduleCleanerMinute = Mid(scheduleCleaner, 48, 2)
            datestartRec = CDate(scheduleCleanerDay & "." & scheduleCleanerMonth & "." & scheduleCleanerYear & " " & scheduleCleanerHour & ":" & scheduleCleanerMinute & ":00")
        Next

        datestoprec = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")

        ' Only the date of the last file the scan returns is kept; with no file found it keeps its
        ' start value, and the jobs are registered.
        If datestartRec <> datestoprec Or datestartRec = CDate("01.01.2000 12:00:00") Then

            os = "Windows_NT".ToUpper()
            ' The OS environment variable decides between the job tool named by PATH5 and
            ' schtasks.
            If os = My.Application.GetEnvironmentVariable("os").ToUpper() Then
                os = " /SAJ " & Chr(34) & scheduleWakename & Chr(34) & " /SJ applicationname=" & Chr(34) & PATH0 & "\InstTool.exe" & Chr(34) & " Parameters=" & Chr(34) & "" & Chr(34) & " Workingdirectory=" & Chr(34) & PATH0 & Chr(34) & " creator=" _
                      & arg & " RunOnlyIfLoggedOn=1 SystemRequired=1 deletewhendone=1 /CTJ startdate=" & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "/" & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "/" & checkDat.Year & " starttime=" & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & ":" & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute) & " disabled=0 type=once /SC " & Chr(34) & arg & Chr(34) & " " & Chr(34) & language & Chr(34)
                ' The quotes are stored back into the PATH5 field, so they stay for the second
                ' call below and for later users of PATH5.
                PATH5 = Chr(34) & PATH5 & Chr(34)
            Else
                PATH5 = "schtasks"
                ' schtasks receives the time as hour:minute and the date as day/month/year from
                ' the raw arguments, without padding.
                os = " /create /tn " & scheduleWakename & " /tr " & Chr(34) & Chr(39) & PATH0 & "\InstTool.exe" & Chr(39) & Chr(34) & " /st " & recordHour & ":" & recordMin & " /sc einmal /sd " & recordDay & "/" & recordMonth & "/" & recordYear
            End If
            Process.Start(PATH5, os)

            os = "Windows_NT".ToUpper()
            If os = My.Application.GetEnvironmentVariable("os").ToUpper() Then
                ' The recorder job starts at the requested time itself with the arguments
                ' -scheduler -silent, while the wake job above runs the helper tool without
                ' arguments.
                os = " /SAJ " & Chr(34) & scheduleRecordername & Chr(34) & " /SJ applicationname=" & Chr(34) & PATH0 & "\CinergyDVR.exe" & Chr(34) & " Parameters=" & Chr(34) & "-scheduler -silent" & Chr(34) & " Workingdirectory=" & Chr(34) & PATH0 & Chr(34) & " creator=" & arg & " RunOnlyIfLoggedOn=1 SystemRequired=1 deletewhendone=1 /CTJ startdate=" & recordMonth & "/" & recordDay & "/" & recordYear & " starttime=" & recordHour & ":" & recordMin & " disabled=0 type=once /SC " & Chr(34) & arg & Chr(34) & " " & Chr(34) & language & Chr(34)
            Else
                os = " /create /tn " & scheduleRecordername & " /tr " & Chr(34) & Chr(39) & PATH0 & "\CinergyDVR.exe" & Chr(39) & Chr(34) & " /st " & recordHour & ":" & recordMin & " /sc einmal /sd " & recordDay & "/" & recordMonth & "/" & recordYear
            End If

            Process.Start(PATH5, os)
        End If
    End Sub
    ''' <summary>
    ''' Same preparation as scheduler_old, but it always runs PATH5 with the /SAJ style job
    ''' arguments, without checking the operating system.
    ''' </summary>
    Private Sub scheduler_jt()
        Dim i As Integer
        Dim oecal As System.Globalization.Calendar()
        Dim os As String = ""
        oecal = New System.Globalization.Calendar() _
        {New System.Globalization.GregorianCalendar()}
        Dim scheduletimer As String

        scheduletimer = " -c" & My.Application.CommandLineArgs(1)

        Dim recordBU As String
        Dim recordDur As String
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String

        recordBU = My.Application.CommandLineArgs(2) & ".mpg"
        recordDur = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        Dim Wd1 As String
        Dim datestart As String
        Dim datestoprec As Date
        Dim datestartRec As Date
        Dim checkDat As Date
        Dim item As String
        Dim arg As String
        Dim language As String
        Dim scheduleCleaner As String
        arg = My.Application.CommandLineArgs(10)
        language = ""
        Dim datu(14) As String
        i = 0
        For Each item In My.Application.CommandLineArgs
            datu(i) = item
            i = i + 1
        Next item
        language = IIf(datu(11) = "", "", datu(11))

        Wd1 = ""
        datestart = ""
        datestartRec = CDate("01.01.2000 12:00:00")
        datestoprec = CDate("01.01.2000 12:00:00")
        checkDat = CDate("01.01.2000 12:00:00")

        'Angaben für das Schreiben der Funktion SchedulerStartUp:
        Dim scheduleRecordername As String
        Dim scheduleWakename As String
        Dim datumteil As Object
        Dim datumteil2 As Object


        scheduleRecordername = "THCScheduledTask" & recordYear & "-" & recordMonth.PadLeft(2, "0"c) & "-" & recordDay.PadLeft(2, "0"c) & "-" & recordHour.PadLeft(2, "0"c) & "-" & recordMin.PadLeft(2, "0"c)
        checkDat = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        checkDat = checkDat.Subtract(New TimeSpan(0, 2, 0))

        Dim datumteil1 As String = "THCScheduledTask" & checkDat.Year & "-"
        datumteil = datumteil1 & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "-"
        datumteil2 = datumteil & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "-"
        datumteil = datumteil2 & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & "-"
        scheduleWakename = datumteil & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute)
        'Datumsvergleich von älterem und neuerem Datum von beiden Versionen bei Schnellerwachen
        Dim scheduleCleanerYear As String = ""
        Dim scheduleCleanerMonth As Object = ""
        Dim scheduleCleanerDay As Object = ""
        Dim scheduleCleanerHour As Object = ""
        Dim scheduleCleanerMinute As Object = ""
        For Each scheduleCleaner In My.Computer.FileSystem.GetFiles(PATH6, FileIO.SearchOption.SearchTopLevelOnly, "THCScheduledTask*")
            ' The same fixed positions on the full path as in scheduler_old apply here.
            scheduleCleanerYear = Mid(scheduleCleaner, 34, 4)
            scheduleCleanerMonth = Mid(scheduleCleaner, 39, 2)
            scheduleCleanerDay = Mid(scheduleCleaner, 42, 2)
            scheduleCleanerHour = Mid(scheduleCleaner, 45, 2)
            scheduleCleanerMinute = Mid(scheduleCleaner, 48, 2)
            datestartRec = CDate(scheduleCleanerDay & "." & scheduleCleanerMonth & "." & scheduleCleanerYear & " " & scheduleCleanerHour & ":" & scheduleCleanerMinute & ":00")
        Next

        datestoprec = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")

        If datestartRec <> datestoprec Or datestartRec = CDate("01.01.2000 12:00:00") Then
            os = " /SAJ " & Chr(34) & scheduleWakename & Chr(34) & " /SJ applicationname=" & Chr(34) & PATH0 & "\InstTool.exe" & Chr(34) & " Parameters=" & Chr(34) & "" & Chr(34) & " Workingdirectory=" & Chr(34) & PATH0 & Chr(34) & " creator=" _
                  & arg & " RunOnlyIfLoggedOn=1 SystemRequired=1 deletewhendone=1 /CTJ startdate=" & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "/" & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "/" & checkDat.Year & " starttime=" & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & ":" & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute) & " disabled=0 type=once /SC " & Chr(34) & arg & Chr(34) & " " & Chr(34) & language & Chr(34)
            Process.Start(PATH5, os)

            os = " /SAJ " & Chr(34) & scheduleRecordername & Chr(34) & " /SJ applicationname=" & Chr(34) & PATH0 & "\CinergyDVR.exe" & Chr(34) & " Parameters=" & Chr(34) & "-scheduler -silent" & Chr(34) & " Workingdirectory=" & Chr(34) & PATH0 & Chr(34) & " creator=" & arg & " RunOnlyIfLoggedOn=1 SystemRequired=1 deletewhendone=1 /CTJ startdate=" & recordMonth & "/" & recordDay & "/" & recordYear & " starttime=" & recordHour & ":" & recordMin & " disabled=0 type=once /SC " & Chr(34) & arg & Chr(34) & " " & Chr(34) & language & Chr(34)
            Process.Start(PATH5, os)
        End If
    End Sub
    ''' <summary>
    ''' Registers two one-time tasks through setScheduler: a wake task two minutes before the start
    ''' that runs the helper tool, and the recorder task at the start time with its arguments. The
    ''' existing task files in PATH6 decide whether registration happens, as described at the test
    ''' below.
    ''' </summary>
    Private Sub scheduler()
        Dim i As Integer
        Dim oecal As System.Globalization.Calendar()
        Dim os As String = ""
        oecal = New System.Globalization.Calendar() _
        {New System.Globalization.GregorianCalendar()}
        Dim scheduletimer As String

        scheduletimer = " -c" & My.Application.CommandLineArgs(1)

        Dim recordBU As String
        Dim recordDur As String
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String

        recordBU = My.Application.CommandLineArgs(2) & ".mpg"
        recordDur = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        Dim Wd1 As String
        Dim datestart As String
        Dim datestoprec As Date
        Dim datestartRec As Date
        Dim checkDat As Date
        Dim item As String
        Dim arg As String
        Dim language As String
        Dim scheduleCleaner As String
        arg = My.Application.CommandLineArgs(10)
        language = ""
        Dim datu(14) As String
        i = 0
        For Each item In My.Application.CommandLineArgs
            datu(i) = item
            i = i + 1
        Next item
        language = IIf(datu(11) = "", "", datu(11))

        Wd1 = ""
        datestart = ""
        datestartRec = CDate("01.01.2000 12:00:00")
        datestoprec = CDate("01.01.2000 12:00:00")
        checkDat = CDate("01.01.2000 12:00:00")

        'Angaben für das Schreiben der Funktion SchedulerStartUp:
        Dim scheduleRecordername As String
        Dim scheduleWakename As String
        Dim datumteil As Object
        Dim datumteil2 As Object


        ' The recorder task name is zero-padded like the wake task name below, so the file scan
        ' finds its parts at fixed places.
        scheduleRecordername = "THCScheduledTask" & recordYear & "-" & recordMonth.PadLeft(2, "0"c) & "-" & recordDay.PadLeft(2, "0"c) & "-" & recordHour.PadLeft(2, "0"c) & "-" & recordMin.PadLeft(2, "0"c)
        ' checkDat is parsed as day.month.year from the arguments and then moved two minutes
        ' earlier for the wake task; a start at 00:01 gives a wake time of 23:59 on the previous
        ' day.
        checkDat = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        checkDat = checkDat.Subtract(New TimeSpan(0, 2, 0))

        Dim datumteil1 As String = "THCScheduledTask" & checkDat.Year & "-"
        datumteil = datumteil1 & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "-"
        datumteil2 = datumteil & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "-"
        datumteil = datumteil2 & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & "-"
        scheduleWakename = datumteil & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute)
        'Datumsvergleich von älterem und neuerem Datum von beiden Versionen bei Schnellerwachen
        Dim scheduleCleanerYear As String = ""
        Dim scheduleCleanerMonth As Object = ""
        Dim scheduleCleanerDay As Object = ""
        Dim scheduleCleanerHour As Object = ""
        Dim scheduleCleanerMinute As Object = ""
        For Each scheduleCleaner In My.Computer.FileSystem.GetFiles(PATH6, FileIO.SearchOption.SearchTopLevelOnly, "THCScheduledTask*")
            ' GetName strips the folder. The 16-character prefix puts the year at 17, month at 22,
            ' day at 25, hour at 28 and minute at 31, as both task names are zero-padded.
            scheduleCleaner = FileIO.FileSystem.GetName(scheduleCleaner)
            scheduleCleanerYear = Mid(scheduleCleaner, 17, 4)
            scheduleCleanerMonth = Mid(scheduleCleaner, 22, 2)
            scheduleCleanerDay = Mid(scheduleCleaner, 25, 2)
            scheduleCleanerHour = Mid(scheduleCleaner, 28, 2)
            scheduleCleanerMinute = Mid(scheduleCleaner, 31, 2)
            datestartRec = CDate(scheduleCleanerDay & "." & scheduleCleanerMonth & "." & scheduleCleanerYear & " " & scheduleCleanerHour & ":" & scheduleCleanerMinute & ":00")
        Next

        datestoprec = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")

        ' Tasks are registered unless the task file found is this recording's own, so a task of
        ' another recording, earlier or later, does not keep this one from starting.
        If datestartRec <> datestoprec Or datestartRec = CDate("01.01.2000 12:00:00") Then
            ' The wake task gets a zero-padded local time as yyyy-MM-ddTHH:mm:ss; setScheduler
            ' adds 30 seconds to it and uses recordDur for the end boundary of both tasks.
            setScheduler(checkDat.Year & "-" & IIf(Len(checkDat.Month.ToString()) < 2, "0" & checkDat.Month, checkDat.Month) & "-" & IIf(Len(checkDat.Day.ToString()) < 2, "0" & checkDat.Day, checkDat.Day) & "T" & IIf(Len(checkDat.Hour.ToString()) < 2, "0" & checkDat.Hour, checkDat.Hour) & ":" & IIf(Len(checkDat.Minute.ToString()) < 2, "0" & checkDat.Minute, checkDat.Minute) & ":00", recordDur, """" & PATH0 & "\InstTool.exe" & """", scheduleWakename, False)
            ' Month and day are not padded here; setScheduler reads the text back with CDate, so a
            ' single-digit month still parses.
            setScheduler(recordYear & "-" & recordMonth & "-" & recordDay & "T" & recordHour.PadLeft(2, "0"c) & ":" & recordMin.PadLeft(2, "0"c) & ":00", recordDur, """" & PATH0 & "\CinergyDVR.exe" & """", scheduleRecordername, True)
        End If
    End Sub

    ''' <summary>
    ''' Splits a time into day, month, year, hour and minute strings; subtracting a zero span leaves
    ''' the time unchanged.
    ''' </summary>
    Private Function UCT(ByVal time As Date) As Array
        Dim utc(4) As String
        Dim utcminus As TimeSpan
        utcminus = New TimeSpan(0, 0, 0, 0)

        time = time.Subtract(utcminus)
        utc(0) = DatePart(DateInterval.Day, (time)) 'StartDayUTC
        ' Adding eleven months and taking the month gives the zero-based month used in the list
        ' for February to December (March gives 2), while January gives 12.
        utc(1) = DatePart(DateInterval.Month, time.AddMonths(11)) 'StartMonthUTC
        utc(2) = DatePart(DateInterval.Year, (time)) 'StartYearUTC
        utc(3) = DatePart(DateInterval.Hour, (time)) 'StartHourUTC
        utc(4) = DatePart(DateInterval.Minute, (time)) 'StartMinuteUTC

        Return utc

    End Function

    ''' <summary>
    ''' Looks argument 1 up in the DVB-T section of the channel list PATH4 and returns slot 0 as the
    ''' key and slot 1 as the channel name, as Para reads them. If no matching line is found the
    ''' program shows a message and ends, so a returned array always has both slots filled.
    ''' </summary>
    Private Function stationDVBT(ByVal pa As String) As Array
        Dim Sender As String
        Dim path4 As String = Me.PATH4
        Dim Senderliste(100) As String
        Dim i As Integer
        Dim Anfang As Object
        Dim ende As Object

        Sender = My.Application.CommandLineArgs(1)
        i = 0
        Anfang = 0
        ende = 0

        ' Argument 1 uses underscores for blanks, and a few names are rewritten to the spelling
        ' used in the channel list.
        Sender = Sender.Replace("_", " ").Trim()
        If Sender = "Sat 1" Then
            Sender = "Sat.1"
        ElseIf Sender = "n tv" Then
            Sender = "n-tv"
        ElseIf UCase(Sender) = UCase("Das Erste ARD") Then
            Sender = "Das Erste"
        End If
        Dim path3 As System.IO.StreamReader
        path3 = New System.IO.StreamReader(System.IO.File.OpenRead(path4))
        i = 0
        Do While path3.Peek() <> -1
            path4 = path3.ReadLine
            ' Only the first DVB-T section is searched; the outer loop stops after it whether or
            ' not the channel was found.
            If InStr(path4, "<Tunerequests_dvbt>", CompareMethod.Text) Then
                ' The name has to appear in double quotes, compared in upper case, so a partial
                ' name inside a longer one does not match.
                Do While InStr(UCase(path4), """" & UCase(Sender) & """", CompareMethod.Text) = 0
                    path4 = path3.ReadLine
                    If InStr(UCase(path4), """" & UCase(Sender) & """", CompareMethod.Text) Then
                        Anfang = 27 '"<Tunerequest_SHT_Channelname="
                        ' The key is cut from the fixed column 27 up to the quote before
                        ' LocatorKey, so it depends on the exact tag prefix in the file.
                        ende = InStr(path4, """ LocatorKey=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        i = i + 1
                        ' '" Name="' is 8 characters, so +8 lands on the value, which ends before
                        ' '" OriginalName='.
                        Anfang = InStr(path4, """ Name=", CompareMethod.Text) + 8
                        ende = InStr(path4, """ OriginalName=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        Exit Do
                    ElseIf InStr(path4, "</Tunerequests_dvbt>", CompareMethod.Text) Then
                        Exit Do
                    End If
                Loop
                Exit Do
            End If
        Loop

        path3.Close()

        ' An empty key or name means the lookup failed; the program ends instead of writing an
        ' entry without a channel.
        If Senderliste(0) = "" Or Senderliste(1) = "" Then
            MsgBox("Achtung: Die Terratec DVB-T Kanalliste ist nicht Sendernamenkonform" & vbLf & _
                "mit der Sendernamenbezeichnung der digitalen TV-Zeitschrift!" & vbLf & vbLf & _
                "Die Aufnahme ist nicht möglich." & vbLf & vbLf & _
                "Bitte konfigurieren Sie die Senderliste!!!" & vbLf & _
                "Senderbezeichnung in der digitalen TV-Zeitschrift:-> " & Sender)
            End
        End If
        Return Senderliste
    End Function 'Senderliste DVB-T

    ''' <summary>
    ''' Same lookup as stationDVBT in the analog section, with the same result layout and the same
    ''' exit on failure, but only two name rewrites.
    ''' </summary>
    Private Function stationAnalog(ByVal pa As String) As Array
        Dim Sender
        Dim path4 As String = Me.PATH4
        Dim Senderliste(100) As String
        Dim i As Integer
        Dim Anfang As Object
        Dim ende As Object

        Sender = My.Application.CommandLineArgs(1)
        i = 0
        Anfang = 0
        ende = 0

        Dim path3 As System.IO.StreamReader
        path3 = New System.IO.StreamReader(System.IO.File.OpenRead(path4))

        Sender = Sender.Replace("_", Chr(32)).Trim()
        If Sender = "Sat 1" Then
            Sender = "Sat.1"
        ElseIf Sender = "n tv" Then
            Sender = "n-tv"
        End If

        i = 0
        Do While path3.Peek() <> -1
            path4 = path3.ReadLine
            If InStr(path4, "<Tunerequests_tv_analog>", CompareMethod.Text) Then
                Do While InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) = 0
                    path4 = path3.ReadLine
                    If InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) Then
                        ' Here the key is located by '" Key="', 7 characters long, instead of a
                        ' fixed column.
                        Anfang = InStr(path4, """ Key=", CompareMethod.Text) + 7
                        ende = InStr(path4, """ LocatorKey=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        i = i + 1
                        Anfang = InStr(path4, """ Name=", CompareMethod.Text) + 8
                        ende = InStr(path4, """ OriginalName=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        Exit Do
                    ElseIf InStr(path4, "</Tunerequests_tv_analog>", CompareMethod.Text) Then
                        Exit Do
                    End If
                Loop
                Exit Do
            End If
        Loop

        path3.Close()

        If Senderliste(0) = "" Or Senderliste(1) = "" Then
            MsgBox("Achtung: Die Terratec Analog Kanalliste ist nicht Sendernamenkonform" & vbLf & _
                "mit der Sendernamenbezeichnung der digitalen TV-Zeitschrift!" & vbLf & vbLf & _
                "Die Aufnahme ist nicht möglich." & vbLf & vbLf & _
                "Bitte konfigurieren Sie die Senderliste!!!" & vbLf & _
                "Senderbezeichnung in der digitalen TV-Zeitschrift:-> " & Sender)
            End
        End If

        Return Senderliste
    End Function 'Senderliste Analog
    ''' <summary>
    ''' Same lookup as stationDVBT in the DVB-C section, with the key cut from the fixed column 27.
    ''' </summary>
    Private Function stationDVBC(ByVal pa As String) As Array
        Dim Sender
        Dim path4 As String = Me.PATH4
        Dim Senderliste(100) As String
        Dim i As Integer
        Dim Anfang As Object
        Dim ende As Object

        Sender = My.Application.CommandLineArgs(1)
        i = 0
        Anfang = 0
        ende = 0

        Dim path3 As System.IO.StreamReader
        path3 = New System.IO.StreamReader(System.IO.File.OpenRead(path4))

        Sender = Sender.Replace("_", Chr(32)).Trim()
        If Sender = "Sat 1" Then
            Sender = "Sat.1"
        ElseIf Sender = "n tv" Then
            Sender = "n-tv"
        End If

        i = 0
        Do While path3.Peek() <> -1
            path4 = path3.ReadLine
            If InStr(path4, "<Tunerequests_dvbc>", CompareMethod.Text) Then
                Do While InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) = 0
                    path4 = path3.ReadLine
                    If InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) Then
                        Anfang = 27 '"<Tunerequest_SHT_Channelname="
                        ende = InStr(path4, """ LocatorKey=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        i = i + 1
                        Anfang = InStr(path4, """ Name=", CompareMethod.Text) + 8
                        ende = InStr(path4, """ OriginalName=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        Exit Do
                    ElseIf InStr(path4, "</Tunerequests_dvbc>", CompareMethod.Text) Then
                        Exit Do
                    End If
                Loop
                Exit Do
            End If
        Loop

        path3.Close()

        If Senderliste(0) = "" Or Senderliste(1) = "" Then
            MsgBox("Achtung: Die Terratec DVB-C Kanalliste ist nicht Sendernamenkonform" & vbLf & _
                "mit der Sendernamenbezeichnung der digitalen TV-Zeitschrift!" & vbLf & vbLf & _
                "Die Aufnahme ist nicht möglich." & vbLf & vbLf & _
                "Bitte konfigurieren Sie die Senderliste!!!" & vbLf & _
                "Senderbezeichnung in der digitalen TV-Zeitschrift:-> " & Sender)
            End
        End If


        Return Senderliste
    End Function 'Senderliste DVB-C
    ''' <summary>
    ''' Same lookup as stationDVBT in the satellite section, with the key cut from the fixed column
    ''' 27.
    ''' </summary>
    Private Function stationSat(ByVal pa As String) As Array
        Dim Sender
        Dim path4 As String = Me.PATH4
        Dim Senderliste(100) As String
        Dim i As Integer
        Dim Anfang As Object
        Dim ende As Object

        Sender = My.Application.CommandLineArgs(1)
        i = 0
        Anfang = 0
        ende = 0

        Sender = Sender.Replace("_", Chr(32)).Trim()
        If Sender = "Sat 1" Then
            Sender = "Sat.1"
        ElseIf Sender = "n tv" Then
            Sender = "n-tv"
        End If

        Dim path3 As System.IO.StreamReader
        path3 = New System.IO.StreamReader(System.IO.File.OpenRead(path4))

        i = 0
        Do While path3.Peek() <> -1
            path4 = path3.ReadLine
            If InStr(path4, "<Tunerequests_dvbs>", CompareMethod.Text) Then
                Do While InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) = 0
                    path4 = path3.ReadLine
                    If InStr(UCase(path4), Chr(34) & UCase(Sender) & Chr(34), CompareMethod.Text) Then
                        Anfang = 27
                        ende = InStr(path4, """ LocatorKey=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        i = i + 1
                        Anfang = InStr(path4, """ Name=", CompareMethod.Text) + 8
                        ende = InStr(path4, """ OriginalName=", CompareMethod.Text)
                        Senderliste(i) = Mid(path4, Anfang, ende - Anfang)
                        Exit Do
                    ElseIf InStr(path4, "</Tunerequests_dvbs>", CompareMethod.Text) Then
                        Exit Do
                    End If
                Loop
                Exit Do
            End If
        Loop

        path3.Close()

        If Senderliste(0) = "" Or Senderliste(1) = "" Then
            MsgBox("Achtung: Die Terratec Sat Kanalliste ist nicht Sendernamenkonform" & vbLf & _
                "mit der Sendernamenbezeichnung der digitalen TV-Zeitschrift!" & vbLf & vbLf & _
                "Die Aufnahme ist nicht möglich." & vbLf & vbLf & _
                "Bitte konfigurieren Sie die Senderliste!!!" & vbLf & _
                "Senderbezeichnung in der digitalen TV-Zeitschrift:-> " & Sender)
            End
        End If


        Return Senderliste
    End Function 'Senderliste Sat

    ''' <summary>
    ''' Uses its own argument layout: 0 to 4 hour, minute, day, month and year, 5 duration, 6 task
    ''' name, 10 user name and 11 password. It starts schtasks to create a one-time task, then scans
    ''' the environment table for the PATH entry and shows messages.
    ''' </summary>
    Private Function RecTimerProve(ByVal time As Date, ByVal dur As Integer) As Date
        Dim stopp As Integer = 0
        Dim par As Object
        Dim envEntry As String
        Dim res As String
        Dim duration As String
        Dim beschreibung As String
        Dim z2 As Integer
        Dim recordHour As String = My.Application.CommandLineArgs(0)
        Dim stunden As Object = ""
        par = ""
        Dim recordMin As String = My.Application.CommandLineArgs(1)
        Dim minuten As Object = ""
        Dim recordDay As String = My.Application.CommandLineArgs(2)
        Dim tag As Object = ""
        Dim recordMonth As String = My.Application.CommandLineArgs(3)
        Dim monat As Object = ""
        Dim recordYear As String = My.Application.CommandLineArgs(4)
        duration = My.Application.CommandLineArgs(5)
        Dim Recordname As String = My.Application.CommandLineArgs(6)
        Dim mydt As Date
        Dim username As String = My.Application.CommandLineArgs(10)
        Dim pw As String = My.Application.CommandLineArgs(11)

        ' The end time is derived and zero-padded, but the task command below uses the start parts
        ' from the arguments.
        mydt = CDate(recordDay & "." & recordMonth & "." & recordYear & " " & recordHour & ":" & recordMin & ":00")
        mydt = mydt.AddSeconds(duration) 'end

        stunden = mydt.Hour
        minuten = mydt.Minute
        tag = mydt.Day
        monat = mydt.Month
        If mydt.Hour < 10 Then
            stunden = "0" & mydt.Hour
        End If
        If mydt.Minute < 10 Then
            minuten = "0" & mydt.Minute
        End If
        If mydt.Day < 10 Then
            tag = "0" & mydt.Day
        End If
        If mydt.Month < 10 Then
            monat = "0" & mydt.Month
        End If

        par = (" /create /tn " & Chr(34) & Recordname & Chr(34) & " /tr " _
            & Chr(34) & "C:\Programme\TerraTec\CinergyDVR.exe" & Chr(34) & " /sc einmal /st " _
            & recordHour & ":" & recordMin & ":00" & " /sd " & recordDay _
            & "/" & recordMonth & "/" & recordYear & " /ru " & Chr(34) & username & Chr(34) & " /rp " & Chr(34) & pw & Chr(34))

        System.Diagnostics.Process.Start("c:\windows\system32\schtasks.exe", CStr(par))

        res = CStr(1)
        ' Environ with a number returns the environment entry in that position as NAME=value; the
        ' loop stops at the first entry starting with PATH= or at an empty result, which marks the
        ' end of the table.
        Do

            envEntry = Environ(res)
            If LSet(envEntry, 5) = "PATH=" Then
                ' Path Length =
                z2 = Len(Environ("PATH"))
                beschreibung = "PATH entry = " & res & " and length = " & z2
                Exit Do
            End If
            res = res + 1
        Loop Until envEntry = ""


        If z2 > 0 Then
            MsgBox(LSet(envEntry, 5))
        End If

        envEntry = My.Application.CommandLineArgs(1)
        MsgBox(My.Application.CommandLineArgs(0) & vbLf & My.Application.CommandLineArgs(1) & vbLf & My.Application.CommandLineArgs(2))
    End Function
    ''' <summary>
    ''' Closing the form is one of the write paths: in the "ja" mode the entry is written and the
    ''' tasks registered with the choices made in the combo boxes.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim cleanup As Integer = 0
        If Timer1.Enabled Then
            MsgBox("Timer noch aktiv! Eine beabsichtigte" & vbLf & "Aufnahme wurde nicht fertig gestellt." & vbLf & "Programm wird geschlossen.")
        End If
        If UCase(PATH7) = UCase("ja") Then
            ' Without a chosen source nothing is written, and the form still closes.
            If CB1.Text = "" Then
                MsgBox("Bitte Aufnahmequelle wählen!")
                Exit Sub
            End If
            ' The combo box index becomes the PATH8 code Para reads, and only the first character
            ' of the other two selections is kept, so their item texts must begin with the code.
            PATH8 = CB1.SelectedIndex
            PARAMETER0 = CB2.Text.Substring(0, 1)
            PARAMETER1 = CB3.Text.Substring(0, 1)
            timelist() 'timelist mit Aufnahmeeintrag versehen
            scheduler() 'schedule mit Timerliste ergänzt
        End If
    End Sub

    ''' <summary>
    ''' Argument 1 "DeleteEntry" selects removal; any other value is a new recording, whose defaults
    ''' from the configuration fill the combo boxes before the time check runs.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If My.Application.CommandLineArgs(1) = "DeleteEntry" Then
            timelistM()
            End
        Else
            ' PATH8, PARAMETER0 and PARAMETER1 are used as item indexes, so they must be numbers
            ' within each list.
            CB1.Text = CB1.Items(PATH8)
            CB2.Text = CB2.Items(PARAMETER0)
            CB3.Text = CB3.Items(PARAMETER1)
            AskRecStart()
        End If

    End Sub

    Private Sub Form1_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated

    End Sub

    ''' <summary>
    ''' Builds a schtasks command for a one-time task that starts another recorder program with the
    ''' station, output file and time limit from arguments 1 to 3; argument 0 becomes the task name,
    ''' and 4 to 8 give hour, minute, day, month and year.
    ''' </summary>
    Private Sub SchedulerWintv_Click(sender As Object, e As System.EventArgs)
        Dim start As New ProcessStartInfo("c:\windows\system32\schtasks.exe") 'path eintragen

        Dim record As String
        Dim scheduletimer As String
        Dim recordBU As String
        Dim Stopzeitrot As String
        Dim recordMin As String
        Dim recordHour As String
        Dim recordDay As String
        Dim recordMonth As String
        Dim recordYear As String
        Dim recordLength As String = My.Application.CommandLineArgs(0)


        scheduletimer = " -c" & My.Application.CommandLineArgs(1)
        recordBU = My.Application.CommandLineArgs(2) & ".mpg"
        Stopzeitrot = My.Application.CommandLineArgs(3)
        recordHour = My.Application.CommandLineArgs(4)
        recordMin = My.Application.CommandLineArgs(5)
        recordDay = My.Application.CommandLineArgs(6)
        recordMonth = My.Application.CommandLineArgs(7)
        recordYear = My.Application.CommandLineArgs(8)

        Dim runUser As String = "PC-EXAMPLE\Benutzer"
        Dim runPassword As String = "YOUR_PASSWORD"
        ' The program arguments are put into the quoted /tr part, so schtasks treats program and
        ' arguments as one command.
        record = "c:\programme\wintv\wintv2k.exe" & scheduletimer _
            & " -mute" & " -ntod" & " -startr:" & recordBU & " -limit:" & Stopzeitrot

        start.Arguments = ("/create /tn " & recordLength & " /tr " & Chr(34) _
            & record & Chr(34) & " /sc einmal " & "/st " & recordHour & ":" & recordMin & ":" & "00 /sd " _
            & recordDay & "/" & recordMonth & "/" & recordYear & " /ru " & runUser & " /rp " & runPassword)

        System.Diagnostics.Process.Start(start)

    End Sub
    ''' <summary>
    ''' Runs when the interval set after detecting a running recording has passed, 40 seconds after
    ''' its end. It stops every process with the recorder's name, writes the deferred entry,
    ''' registers the tasks and ends the program.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim i As Integer = 0
        Dim tasksList() As Process = Process.GetProcessesByName("CinergyDVR")
        Dim tasksItem As Process
        i = 1

        For Each tasksItem In tasksList
            tasksItem.Kill()
        Next

        If i = 1 Then
            timelist() 'timelist mit Aufnahmeeintrag versehen
            scheduler() 'schedule mit Timerliste ergänzt
        End If
        End
    End Sub
    ''' <summary>
    ''' The window title shows the chosen recording source.
    ''' </summary>
    Private Sub CB1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB1.SelectedIndexChanged
        Me.Text = CB1.Text
    End Sub

    ''' <summary>
    ''' Same write path as closing the form in the "ja" mode, but it ends the program afterwards;
    ''' without a chosen source it returns and the form stays open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cleanup As Integer = 0
        If Timer1.Enabled Then
            MsgBox("Timer noch aktiv! Eine beabsichtigte" & vbLf & "Aufnahme wurde nicht fertig gestellt." & vbLf & "Programm wird geschlossen.")
        End If
        If UCase(PATH7) = UCase("ja") Then

            If CB1.Text = "" Then
                MsgBox("Bitte Aufnahmequelle wählen!")
                Exit Sub
            End If
            ' The choices are copied into the shared fields first, because Para and scheduler read
            ' them from there.
            PATH8 = CB1.SelectedIndex
            PARAMETER0 = CB2.Text.Substring(0, 1)
            PARAMETER1 = CB3.Text.Substring(0, 1)
            timelist() 'timelist mit Aufnahmeeintrag versehen
            scheduler() 'schedule mit Timerliste ergänzt
            End
        End If

    End Sub

End Class
