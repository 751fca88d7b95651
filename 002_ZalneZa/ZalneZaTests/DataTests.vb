''' <summary>
''' The holiday data as the module's public calls read it, the rules the dates rest on, the FF.dat
''' override, and the iCal calls.
''' </summary>
Public Class DataTests
    Implements IDisposable

    Public Sub New()
        Aufraeumen()
        ' DatesFromiCal is shared across tests, so slots left by an earlier test are dropped.
        DatesFromiCal.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The FF.dat test changes the year range to 2030–2031, so it is put back to 2016–2021
        ' here.
        MinJahrFerien = 2016
        MaxJahrFerien = 2021
        DatesFromiCal.Clear()
        Aufraeumen()
    End Sub

    Private Shared Function Termin(strName As String) As String
        ' Holidays sit in arrFeiertage at indexes 1 to cntFeiertage. Single throws unless the name
        ' occurs exactly once in the loaded year.
        Return arrFeiertage.Skip(1).Take(cntFeiertage).Single(Function(f) f.Bezeichnung = strName).Termin
    End Function

    <Theory>
    <InlineData("DE", "Karfreitag", "10.04.2020")>
    <InlineData("DE", "Fronleichnam", "11.06.2020")>
    <InlineData("DE", "Buß- und Bettag", "18.11.2020")>
    <InlineData("DE", "Tag der Deutschen Einheit", "03.10.2020")>
    <InlineData("AT", "Nationalfeiertag", "26.10.2020")>
    <InlineData("CH", "Auffahrt", "21.05.2020")>
    <InlineData("CH", "Bettagsmontag", "21.09.2020")>
    Public Sub FeiertageLadenGivesEachHolidaysDay(strLand As String, strName As String, strDatum As String)
        FeiertageLaden(strLand, 2020)
        ' The expected date is written as dd.MM.yyyy and passed through MyDT2UserDT, the same form
        ' the loaded Termin has.
        Assert.Equal(MyDT2UserDT(strDatum), Termin(strName))
    End Sub

    <Fact>
    Public Sub BussUndBettagIsTheWednesdayBefore23NovemberInSachsenOnly()
        FeiertageLaden("DE", 2016)
        ' This takes the raw code for Buß- und Bettag from the built-in Feiertage resource: the
        ' text between "Buß- und Bettag=" and the next "|".
        Dim strCode As String = Split(Split(Global.ZalneZa.My.Resources.Resources.Feiertage, "Buß- und Bettag=")(1), "|")(0)
        For intJahr As Integer = 2016 To 2030
            Dim dt As Date = INICodeToDate(strCode, intJahr)
            Assert.Equal(DayOfWeek.Wednesday, dt.DayOfWeek)
            ' In every year from 2016 to 2030 the date must be a Wednesday from 16 to 22 November,
            ' which is the Wednesday before 23 November.
            Assert.InRange(dt, New Date(intJahr, 11, 16), New Date(intJahr, 11, 22))
        Next
        ' GetInclFTs gives a state's holidays as a semicolon list. Sachsen has Buß- und Bettag,
        ' Bayern has Fronleichnam but not Buß- und Bettag, and Bremen's list starts with Neujahr.
        Assert.Contains("Buß- und Bettag", GetInclFTs("SN"))
        Assert.DoesNotContain("Buß- und Bettag", GetInclFTs("BY"))
        Assert.Contains("Fronleichnam", GetInclFTs("BY"))
        Assert.StartsWith("Neujahr;", GetInclFTs("HB"))
    End Sub

    <Fact>
    Public Sub FeiertageLadenWithThisCurrNextLoadsThreeYearsSortedByDay()
        FeiertageLaden("AT", 2020)
        Dim intEinJahr As Integer = cntFeiertage
        ' With the third argument True, the previous, current and next year are loaded, so three
        ' times the entries of one year.
        FeiertageLaden("AT", 2020, True)
        Assert.Equal(3 * intEinJahr, cntFeiertage)
        ' Entries are ordered by day within the year, so the first three are New Year's Day of
        ' 2019, 2020 and 2021. Sorting them by the year part fixes the expected order.
        Assert.Equal({"01.01.2019", "01.01.2020", "01.01.2021"}, arrFeiertage.Skip(1).Take(3).Select(Function(f) f.Termin).OrderBy(Function(s) s.Substring(6)).ToArray)
        ' The last entry's SortKey is 1226, which is 26 December in month-day order.
        Assert.Equal("1226", arrFeiertage(cntFeiertage).SortKey)
    End Sub

    <Fact>
    Public Sub EasterAndTheCodesRules()
        Assert.Equal(New Date(2024, 3, 31), EasterSunday(2024))
        Assert.Equal(New Date(2019, 4, 21), EasterSunday(2019))
        Assert.Equal(New Date(1981, 4, 19), EasterSunday(1981))
        Assert.Equal(New Date(1954, 4, 18), EasterSunday(1954))
        ' A year as early as 1500 is expected to throw some exception.
        Assert.ThrowsAny(Of Exception)(Sub() EasterSunday(1500))
        Assert.Equal(New Date(4501, 1, 1), INICodeToDate("0100101", 2020))
        ' This code gives 10 April for 2020, the same day as the Karfreitag row above.
        Assert.Equal(New Date(2020, 4, 10), INICodeToDate("020020000000000", 2020))
        ' Without a year argument, INICodeToDate uses the current year.
        Assert.Equal(New Date(Now.Year, 12, 25), INICodeToDate("010251200000000"))
        ' MyDT2UserDT drops the time part.
        Assert.Equal("03.10.2020", MyDT2UserDT("03.10.2020 12:34:56"))
    End Sub

    <Fact>
    Public Sub StateNamesAndCodesMapBothWays()
        Assert.Equal("Bayern", BLKTName("DE", "BY"))
        Assert.Equal("Wien", BLKTName("AT", "WN"))
        Assert.Equal("Zürich", BLKTName("CH", "ZH"))
        ' An unknown state code comes back with "= ???" appended. So does an unknown name in
        ' Germany, while the Swiss unknown name gives XY.
        Assert.Equal("XX= ???", BLKTName("DE", "XX"))
        Assert.Equal("SN", BLKTKuerzel("DE", "Sachsen"))
        Assert.Equal("NÖ", BLKTKuerzel("AT", "Niederösterreich"))
        Assert.Equal("Nirgends= ???", BLKTKuerzel("DE", "Nirgends"))
        Assert.Equal("XY", BLKTKuerzel("CH", "xyland"))
    End Sub

    <Fact>
    Public Sub FerienLadenKeepsRangesAndSingleDaysPerState()
        FerienLaden("DE")
        Dim Ferien = arrFerien.Skip(1).Take(cntFerien).ToList
        ' Each of the 16 German states appears among the loaded entries.
        Assert.Equal(16, Ferien.Select(Function(f) f.BLKTKuerzel).Distinct.Count)
        ' one line per state, period and year
        Dim Termine = Function(strName As String) Ferien.Where(Function(f) f.BLKTKuerzel = "BY" And f.Bezeichnung = strName).Select(Function(f) f.Termine).ToList
        ' Termine is a comma list of "from~to" ranges and single days. Bayern's Herbstferien 2019
        ' hold one range plus 20.11.2019.
        Assert.Contains("29.07.2019~09.09.2019", Termine("Sommerferien"))
        Assert.Contains("28.10.2019~31.10.2019,20.11.2019", Termine("Herbstferien"))
        FerienLaden("CH")
        ' Swiss entries keep the canton code at the start of the Bundesland text.
        Assert.Contains(arrFerien.Skip(1).Take(cntFerien), Function(f) f.BLKTKuerzel = "ZH" And f.Bundesland.StartsWith("ZH"))
    End Sub

    <Fact>
    Public Sub FFDatInTheDataFolderOverridesTheBuiltInTables()
        ' FF.dat holds Base64 lines: the year range, a holiday line using "-" between dates, two
        ' empty lines, and holiday sections in INI form. It is written in the system default
        ' encoding.
        SaveTextFile(StrToBase64("2030,2031") & vbCrLf &
                     StrToBase64("DE|Bayern|Testferien|01.08.2030-05.08.2030") & vbCrLf &
                     StrToBase64("") & vbCrLf & StrToBase64("") & vbCrLf &
                     StrToBase64("[DE]" & vbCrLf & "Testtag=010020300000000|*" & vbCrLf & "[AT]"),
                     AppDataPath() & "FF.dat", System.Text.Encoding.Default)
        FerienLaden("DE")
        ' Once FF.dat is present, only its one entry is loaded, its "-" becomes "~", and the year
        ' range comes from its first line.
        Assert.Equal(1, cntFerien)
        Assert.Equal("01.08.2030~05.08.2030", arrFerien(1).Termine)
        Assert.Equal(2030, MinJahrFerien)
        Assert.Equal(2031, MaxJahrFerien)
        FeiertageLaden("DE", 2030)
        ' The built-in holiday table is replaced as well: Germany 2030 holds only Testtag.
        Assert.Equal(1, cntFeiertage)
        Assert.Equal("02.03.2030", arrFeiertage(1).Termin)
    End Sub

    <Fact>
    Public Sub ICalFilesAreReadRemovedAndReordered()
        Dim strFile As String = IO.Path.Combine(AppDataPath(), "test.ics")
        ' The first event is all-day, with VALUE=DATE. The second has a UTC time and no DTEND.
        IO.File.WriteAllText(strFile, "BEGIN:VCALENDAR" & vbCrLf &
            "BEGIN:VEVENT" & vbCrLf & "SUMMARY:Sommerferien" & vbCrLf & "DTSTART;VALUE=DATE:20200727" & vbCrLf & "DTEND;VALUE=DATE:20200908" & vbCrLf & "END:VEVENT" & vbCrLf &
            "BEGIN:VEVENT" & vbCrLf & "SUMMARY:Herbst" & vbCrLf & "DTSTART:20201031T080000Z" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR")
        For i As Integer = 0 To 2
            ' The same file goes into slots 0, 1 and 2, so a later removal can show the
            ' renumbering.
            Assert.True(AddiCalDates(i, strFile))
        Next
        Dim termine = DatesFromiCal(0)
        Assert.Equal(2, termine.Count)
        Assert.Equal("Sommerferien", termine(0).SUMMARY)
        Assert.Equal(New Date(2020, 7, 27), termine(0).DTSTART)
        ' DTEND is kept as written: 8 September.
        Assert.Equal(New Date(2020, 9, 8), termine(0).DTEND)
        ' 8:00 UTC, kept as local time
        Assert.Equal(DateTimeKind.Local, termine(1).DTSTART.Kind)
        Assert.Equal(New Date(2020, 10, 31, 8, 0, 0, DateTimeKind.Utc), termine(1).DTSTART.ToUniversalTime)
        ' Without a trailing Z, the clock time comes back unchanged, with no time-zone conversion.
        Assert.Equal(New Date(2020, 10, 31, 8, 0, 0), ConvertiCalDateToDate("20201031T080000"))

        Dim dritte = DatesFromiCal(2)
        ' Removing slot 1 with True moves slot 2 down to 1, so the keys stay 0 and 1, and the
        ' moved list is the same object.
        RemoveiCalDates(1, True)
        Assert.Equal({0, 1}, DatesFromiCal.Keys.OrderBy(Function(k) k).ToArray)
        Assert.Same(dritte, DatesFromiCal(1))

        IO.File.WriteAllText(strFile, "BEGIN:VCALENDAR" & vbCrLf & "END:VCALENDAR")
        Dim blnRet As Boolean = True
        ' A calendar with no events is refused: False and one message.
        Dim texte = Dialoge(Sub() blnRet = AddiCalDates(5, strFile))
        Assert.False(blnRet)
        Assert.Contains("iCal-Kalender konnte nicht eingebunden werden", texte.Single)
        IO.File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub DownloadiCalSavesTheCalendarOrReportsTheUrl()
        ' The target is AppDataPath\iCal plus the last URL segment. ".ics" is added when that
        ' segment has none.
        Assert.Equal(IO.Path.Combine(AppDataPath(), "iCal", "ferien.ics"), GetFileNameOfiCal("webcal://localhost/kal/ferien.ics"))
        Assert.Equal(IO.Path.Combine(AppDataPath(), "iCal", "feiertage.ics"), GetFileNameOfiCal("http://localhost/kal/feiertage"))

        ' Binding to port 0 lets the system pick a free port. The listener is stopped at once so
        ' that HttpListener can use that port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim intPort As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Using srv As New Net.HttpListener
            srv.Prefixes.Add("http://localhost:" & intPort & "/")
            srv.Start()
            ' The background task serves exactly one request, a minimal calendar. GetContext
            ' blocks until that request comes.
            Dim antwort = Threading.Tasks.Task.Run(
                Sub()
                    Dim ctx = srv.GetContext()
                    Dim b = Text.Encoding.UTF8.GetBytes("BEGIN:VCALENDAR" & vbCrLf & "END:VCALENDAR")
                    ctx.Response.OutputStream.Write(b, 0, b.Length)
                    ctx.Response.Close()
                End Sub)
            Dim strURL As String = "webcal://localhost:" & intPort & "/kal/schule.ics"
            Assert.Empty(Dialoge(Sub() DownloadiCal(strURL)))
            ' The wait is bounded so a missed request cannot hang the test.
            antwort.Wait(5000)
            Assert.StartsWith("BEGIN:VCALENDAR", IO.File.ReadAllText(GetFileNameOfiCal(strURL)))
            IO.File.Delete(GetFileNameOfiCal(strURL))
        End Using
        ' Leaving the Using block disposed the listener, so nothing answers on the port and the
        ' download reports failure.
        Dim texte = Dialoge(Sub() DownloadiCal("http://localhost:" & intPort & "/kal/fehlt.ics"))
        Assert.Contains("kein iCal-Kalender heruntergeladen", texte.Single)
    End Sub

End Class
