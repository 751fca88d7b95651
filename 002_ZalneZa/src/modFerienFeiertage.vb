' Loads school-holiday periods and public holidays for German, Austrian and Swiss regions, reads
' and downloads iCal calendars, and writes chosen holidays as all-day appointments into calendar
' folders. FerienLaden fills holiday periods. FeiertageLaden fills public holidays: it reads a
' section through ReadINICode, turns each coded rule into a date through SplitINICode,
' INICodeToDate, EasterSunday and FirstXofY, then sorts the result. Both read the Base64 lines of
' FF.dat in the application data folder when that file exists, else the built-in resources, and
' CreateDATFile writes FF.dat in that same line order. Results go into the shared 1-based arrays
' arrFerien and arrFeiertage with their counters, and each load replaces the earlier contents.
' DownloadiCal fetches iCal files and AddiCalDates parses them into DatesFromiCal under a
' caller-chosen index.
Imports System.Net
Imports System.IO
Imports ZalneZa.modMsgBoxExInpBoxEx
Imports System.Globalization

Public Module modFerienFeiertage
    ''' <summary>
    ''' Holiday periods from the last FerienLaden call; slot 0 stays empty and entries run from 1 to
    ''' cntFerien.
    ''' </summary>
    Public arrFerien() As tFerien
    Public cntFerien As Integer
    ''' <summary>
    ''' Public holidays from the last FeiertageLaden call, 1-based up to cntFeiertage and sorted by
    ''' SortKey.
    ''' </summary>
    Public arrFeiertage() As tFeiertage
    Public cntFeiertage As Integer
    Public strInclFTs As String
    Public Const DefinitionsFile As String = "iCalDefinitions.xml"

    ''' <summary>
    ''' Each entry is "code;name". BLKTName searches these tables by code prefix and BLKTKuerzel by
    ''' name substring, and FerienLaden maps region names to codes through them.
    ''' </summary>
    Public arrBLKuerzelDE() As String = {"BW;Baden-Württemberg", "BY;Bayern", "BE;Berlin", "BB;Brandenburg",
                                 "HB;Bremen", "HH;Hamburg", "HE;Hessen", "MV;Mecklenburg-Vorpommern",
                                 "NI;Niedersachsen", "NW;Nordrhein-Westfalen", "RP;Rheinland-Pfalz",
                                 "SL;Saarland", "SN;Sachsen", "ST;Sachsen-Anhalt", "SH;Schleswig-Holstein",
                                 "TH;Thüringen"}

    Public arrBLKuerzelAT() As String = {"BL;Burgenland", "KT;Kärnten", "NÖ;Niederösterreich", "OÖ;Oberösterreich",
                                 "SB;Salzburg", "SM;Steiermark", "TR;Tirol", "VB;Vorarlberg", "WN;Wien"}

    ''' <summary>
    ''' Swiss table, which BLKTName and BLKTKuerzel also use for any country other than DE and AT.
    ''' </summary>
    Public arrKTKuerzelCH() As String = {"AG;Aargau", "AI;Innerrhoden", "AR;Ausserrhoden", "BL;Basel Landschaft",
                                 "BS;Basel Stadt", "BE;Bern", "FR;Freiburg", "GE;Genf", "GL;Glarus",
                                 "GR;Graubünden", "JU;Jura", "LU;Luzern", "NE;Neuenburg", "NW;Nidwalden",
                                 "OW;Obwalden", "SH;Schaffhausen", "SZ;Schwyz", "SG;St. Gallen", "SO;Solothurn",
                                 "TI;Tessin", "TG;Thurgau", "UR;Uri", "VD;Waadt", "VS;Wallis", "ZG;Zug",
                                 "ZH;Zürich", "FL;Liechtenstein"}

    ''' <summary>
    ''' Defaults for the selected country, region and year. ShowFerienuebersicht reads CurrCountry
    ''' and CurrBLKTName, and the load routines write CurrYear into their log lines.
    ''' </summary>
    Public CurrCountry As String = "DE"
    Public CurrCountryName As String = "Deutschland"
    Public CurrBLKT As String = "SH"
    Public CurrBLKTName As String = "Schleswig-Holstein"
    Public CurrYear As Integer = Now.Year

    Public CurrCountryFerien As String = "DE"
    Public CurrCountryNameFerien As String = "Deutschland"
    Public CurrBLKTFerien As String = "SH"
    Public CurrBLKTNameFerien As String = "Schleswig-Holstein"
    Public CurrCountryFeiertage As String = "DE"
    Public CurrCountryNameFeiertage As String = "Deutschland"
    Public CurrBLKTFeiertage As String = "SH"
    Public CurrBLKTNameFeiertage As String = "Schleswig-Holstein"

    Public DatesToMark As New List(Of Date)
    ''' <summary>
    ''' Evaluated when the module is initialised, so the default marking colour is entry 2 of
    ''' GetMarkColor.
    ''' </summary>
    Public DatesToMarkColor As Color = modFerienFeiertage.GetMarkColor(2)
    ''' <summary>
    ''' Parsed iCal events per index. AddiCalDates fills it, and RemoveiCalDates can keep its keys
    ''' contiguous.
    ''' </summary>
    Public DatesFromiCal As New Dictionary(Of Integer, List(Of tiCalTermin))
    Public iCalDatesToMark As New Dictionary(Of Date, tiCalCalenderUnit)
    Public iCalLegends As New Dictionary(Of String, Color)

    ''' <summary>
    ''' Year range of the holiday-period data. FerienLaden overwrites both values from the first
    ''' line of FF.dat when that file exists, and CreateDATFile writes them into that line.
    ''' </summary>
    Public MinJahrFerien As Integer = 2016
    Public MaxJahrFerien As Integer = 2021

    ''' <summary>
    ''' One region's holiday periods. FerienLaden builds Termine as comma-separated entries, each
    ''' either "dd.MM.yyyy~dd.MM.yyyy" or a single date.
    ''' </summary>
    Public Structure tFerien
        Dim Land As String
        Dim Bundesland As String
        Dim BLKTKuerzel As String
        Dim Bezeichnung As String
        Dim Termine As String
        Dim Done As Boolean
    End Structure
    ''' <summary>
    ''' One public holiday in one year. SortKey is the "MMdd" of its date, Bundesland is "*" or a
    ''' ";"-separated list of region codes, and Termin is the date in the user's short date format.
    ''' </summary>
    Public Structure tFeiertage
        Dim SortKey As String
        Dim Land As String
        Dim Bundesland As String
        Dim Bezeichnung As String
        Dim Termin As String
    End Structure

    ''' <summary>
    ''' Fields of one VEVENT as picked out by AddiCalDates; properties missing from the event keep
    ''' their default value.
    ''' </summary>
    Public Structure tiCalTermin
        Dim CREATED As Date
        Dim LASTMODIFIED As Date
        Dim DTSTAMP As Date
        Dim SUMMARY As String
        Dim URL As String
        Dim DTSTART As Date
        Dim DTEND As Date
        Dim DESCRIPTION As String
    End Structure

    ''' <summary>
    ''' Being a class, a value read from iCalDatesToMark is a reference, so changes made through it
    ''' are seen by the dictionary entry.
    ''' </summary>
    Public Class tiCalCalenderUnit
        Public LegendColor As Color
        Public ToolTip As String
    End Class


    ''' <summary>
    ''' Reads an .ics file, collects every VEVENT into a list of tiCalTermin and stores that list
    ''' under index in DatesFromiCal. Returns False after a message when the file has no VEVENT or
    ''' cannot be read, or when index is already a key.
    ''' </summary>
    Public Function AddiCalDates(index As Integer, fileName As String) As Boolean
        Dim strTmp As String = String.Empty
        Dim strLines() As String = Nothing
        Dim icalTermin As New tiCalTermin
        Dim icalTermine As List(Of tiCalTermin) = Nothing
        Dim strParts() As String = Nothing
        Try
            Using objSR As New StreamReader(fileName)
                strTmp = objSR.ReadToEnd
            End Using

            icalTermine = New List(Of tiCalTermin)
            ' Splitting on LF alone leaves a trailing CR on lines from CRLF files, so the loop
            ' below strips it before matching.
            strLines = strTmp.Split(vbLf)
            ' The check runs on the whole text before any parsing, so a file without events adds
            ' nothing to DatesFromiCal.
            If Not strTmp.Contains("BEGIN:VEVENT") Then
                MsgBoxError("iCal-Kalender konnte nicht eingebunden werden!", "", "", False)
                Return False
            End If
            ' Lines outside BEGIN:VEVENT blocks, such as calendar headers or time-zone blocks, are
            ' skipped.
            For i As Integer = 0 To strLines.Length - 1
                If strLines(i).Contains("BEGIN:VEVENT") Then
                    icalTermin = New tiCalTermin
                    ' The inner loop advances i itself and stops on the END:VEVENT line, so the
                    ' outer For continues right after the block just read.
                    Do Until strLines(i).Contains("END:VEVENT") Or i >= strLines.Length
                        strLines(i) = Replace(strLines(i), vbCr, "") ' do this first
                        strLines(i) = Replace(strLines(i), vbLf, "") ' then this
                        strLines(i) = Replace(strLines(i), vbCrLf, "") ' and at last this one
                        ' Splitting at the first colon only keeps any later colons inside the
                        ' value, so URLs and times stay whole in strParts(1).
                        strParts = strLines(i).Split(":".ToCharArray, 2)
                        If strParts.Length > 1 Then
                            ' StartsWith also accepts property parameters, so
                            ' "DTSTART;VALUE=DATE:20240101" is matched as DTSTART and only the
                            ' part after the colon is parsed.
                            If strParts(0).StartsWith("CREATED") Then
                                icalTermin.CREATED = ConvertiCalDateToDate(strParts(1))
                            ElseIf strParts(0).StartsWith("LAST-MODIFIED") Then
                                icalTermin.LASTMODIFIED = ConvertiCalDateToDate(strParts(1))
                            ElseIf strParts(0).StartsWith("DTSTAMP") Then
                                icalTermin.DTSTAMP = ConvertiCalDateToDate(strParts(1))
                            ElseIf strParts(0).StartsWith("SUMMARY") Then
                                icalTermin.SUMMARY = strParts(1)
                            ElseIf strParts(0).StartsWith("URL") Then
                                icalTermin.URL = strParts(1)
                            ElseIf strParts(0).StartsWith("DTSTART") Then
                                icalTermin.DTSTART = ConvertiCalDateToDate(strParts(1))
                            ElseIf strParts(0).StartsWith("DTEND") Then
                                icalTermin.DTEND = ConvertiCalDateToDate(strParts(1))
                            ElseIf strParts(0).StartsWith("DESCRIPTION") Then
                                icalTermin.DESCRIPTION = strParts(1)
                            End If
                        End If
                        i += 1
                    Loop
                    icalTermine.Add(icalTermin)
                End If
            Next i
            ' Dictionary.Add throws when index is already used; the Catch turns that into a
            ' message and a False result.
            DatesFromiCal.Add(index, icalTermine)
            Return True
        Catch ex As Exception
            MsgBoxError(ex.Message, "", "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Drops the events stored under index. With reorderDictionary, each later key moves down by
    ''' one so the keys stay 0 to Count-1. Example: with keys 0, 1, 2 and index 1, Count becomes 2;
    ''' at i = 1 the list under key 2 is re-added as key 1 and key 2 is removed, which leaves keys 0
    ''' and 1. Errors are shown in a message, not thrown.
    ''' </summary>
    Public Sub RemoveiCalDates(index As Integer, Optional reorderDictionary As Boolean = False)
        Try
            DatesFromiCal.Remove(index)
            If reorderDictionary Then
                For i As Integer = 0 To DatesFromiCal.Count - 1
                    If i >= index Then
                        DatesFromiCal.Add(i, DatesFromiCal.Item(i + 1))
                        DatesFromiCal.Remove(i + 1)
                    End If
                Next i
            End If
        Catch ex As Exception
            MsgBoxError(ex.Message, "", "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the value part of an iCal date property. With a "T" it reads date and time from 16
    ''' characters when a Z is present, else from 15; without a "T" it reads only the first 8
    ''' characters as a date at midnight. Example: "20240315T093000Z" becomes 15 March 2024
    ''' 09:30:00, matched as a literal pattern with no time-zone shift. Shorter strings make
    ''' Substring throw, which AddiCalDates catches.
    ''' </summary>
    Public Function ConvertiCalDateToDate(icalDate As String) As Date
        If icalDate.Contains("T") Then
            If icalDate.Contains("Z") Then
                Return Date.ParseExact(icalDate.Substring(0, 16), "yyyyMMddTHHmmssZ",
                                       CultureInfo.InvariantCulture)
            Else
                Return Date.ParseExact(icalDate.Substring(0, 15), "yyyyMMddTHHmmss",
                                       CultureInfo.InvariantCulture)
            End If
        Else
            Return Date.ParseExact(icalDate.Substring(0, 8), "yyyyMMdd",
                                   CultureInfo.InvariantCulture)
        End If
    End Function

    ''' <summary>
    ''' Builds the local path for a downloaded calendar. It takes the last segment of the URL,
    ''' strips characters invalid in file names, places the result under the iCal folder of
    ''' AppDataPath, and appends ".ics" unless the name already ends with it. An empty segment is
    ''' not combined with the folder and becomes just ".ics".
    ''' </summary>
    Public Function GetFileNameOfiCal(iCalURL As String) As String
        Dim strResult As String = IO.Path.GetFileName(iCalURL)
        Dim c As Char
        For Each c In IO.Path.GetInvalidFileNameChars()
            strResult = strResult.Replace(c, "")
        Next
        If strResult <> String.Empty Then strResult = IO.Path.Combine(AppDataPath, "iCal", strResult)
        If Not strResult.EndsWith(value:=".ics") Then strResult &= ".ics"
        Return strResult
    End Function

    Public Function PrepareiCalURL(iCalURL As String) As String
        Dim strURL As String = Replace(iCalURL, "webcal", "http")
        Return strURL
    End Function

    ''' <summary>
    ''' Downloads the calendar at iCalURL into the file named by GetFileNameOfiCal, creating the
    ''' iCal folder first if needed. Any failure inside the Try only shows a message.
    ''' </summary>
    Public Sub DownloadiCal(iCalURL As String)
        Dim objRequest As HttpWebRequest = HttpWebRequest.Create(PrepareiCalURL(iCalURL))
        Dim oResponse As WebResponse = Nothing
        Dim oReader As IO.StreamReader = Nothing
        Dim strFileName As String = GetFileNameOfiCal(iCalURL)

        Try
            If Not IO.Directory.Exists(IO.Path.Combine(AppDataPath, "iCal")) Then IO.Directory.CreateDirectory(IO.Path.Combine(AppDataPath, "iCal"))
            objRequest.Method = "GET"
            ' Lets the server send gzip or deflate content, which is unpacked before ReadToEnd
            ' sees it.
            objRequest.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
            oResponse = objRequest.GetResponse
            oReader = New IO.StreamReader(oResponse.GetResponseStream)
            ' The file is opened with overwrite only once the server has answered, so a failed
            ' download leaves an earlier file as it was.
            Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(IO.Path.Combine(AppDataPath, "iCal", strFileName), False)

            sw.WriteLine(oReader.ReadToEnd)
            sw.Flush()
            oReader.Close()
            oResponse.Close()
            sw.Close()
        Catch ex As Exception
            MsgBoxError("Unter der angegebenen Adresse konnte kein iCal-Kalender heruntergeladen werden. Bitte überprüfen Sie die URL und probieren Sie es erneut.", "", "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the holiday editor modally under a wait cursor and disposes it afterwards. On Error
    ''' Resume Next lets the cursor be restored even if the dialog fails.
    ''' </summary>
    Public Sub ShowEditFeiertage()
        On Error Resume Next
        ' DoEvents around the cursor change lets the interface repaint before the modal dialog
        ' blocks.
        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        Dim frmF As New frmEditFeiertage
        With frmF
            .ShowDialog()
            .Dispose()
        End With
        frmF = Nothing

        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        DoEvents()
    End Sub

    ''' <summary>
    ''' Opens the holiday-period overview for the region in CurrBLKTName. For Switzerland only a
    ''' notice is shown and no form is created.
    ''' </summary>
    Public Sub ShowFerienuebersicht()
        On Error Resume Next

        If CurrCountry = "CH" Then
            MsgBoxInfo("Eine Ferienübersicht kann für die Schweiz aufgrund der individuellen Ferientermine pro Kanton und Schule nicht bereitgestellt werden...", "", 0, Nothing, "", False)
            Exit Sub
        End If

        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        Dim frmFU As New frmFerienUebersicht
        With frmFU
            .clBLKT.Text = CurrBLKTName
            .ShowDialog()
            .Dispose()
        End With
        frmFU = Nothing

        DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        DoEvents()
    End Sub
    ''' <summary>
    ''' Returns the names of all loaded holidays that apply everywhere ("*") or to the given region
    ''' code, joined by ";" with no trailing separator. With no match the result is an empty string.
    ''' </summary>
    Public Function GetInclFTs(ByVal strBLKTKuerzel) As String
        Dim strBL As String
        Dim strName As String
        Dim intFT As Integer

        ' Local variable that hides the module field of the same name, so the field is left
        ' unchanged.
        Dim strInclFTs As String = ""

        On Error Resume Next

        For intFT = 1 To cntFeiertage
            strName = arrFeiertage(intFT).Bezeichnung
            ' Appending ";" makes the last code in the list end like the others. Example:
            ' Bundesland "BW;BY" becomes "BW;BY;", which contains "BY;".
            strBL = arrFeiertage(intFT).Bundesland & ";"
            If strBL = "*;" Or strBL.Contains(strBLKTKuerzel & ";") Then
                strInclFTs = strInclFTs & strName & ";"
            End If
        Next intFT
        If strInclFTs <> "" Then
            strInclFTs = Left(strInclFTs, Len(strInclFTs) - 1)
        End If
        Return strInclFTs
    End Function


    ''' <summary>
    ''' Finds a region's name by code in the table for theCountry; any country other than DE and AT
    ''' uses the Swiss table. Returns code &amp; "= ???" when no line starts with the code.
    ''' </summary>
    Public Function BLKTName(ByVal theCountry As String, ByVal strBLKTKuerzel As String) As String
        Dim strLine As String
        Dim arrTMP() As String

        On Error Resume Next

        If theCountry = "DE" Then
            arrTMP = arrBLKuerzelDE
        ElseIf theCountry = "AT" Then
            arrTMP = arrBLKuerzelAT
        Else
            arrTMP = arrKTKuerzelCH
        End If
        For Each strLine In arrTMP
            If strLine.StartsWith(strBLKTKuerzel) Then Return Split(strLine, ";")(1)
        Next strLine
        Return strBLKTKuerzel & "= ???"
    End Function

    ''' <summary>
    ''' Reverse lookup: the first table line that contains the name gives its code. Example: ("DE",
    ''' "Bayern") returns "BY", and ("CH", "Basel") matches "Basel Landschaft" first and returns
    ''' "BL". For Switzerland an unlisted name falls back to its first two letters in upper case, so
    ''' "Chur" gives "CH"; other countries return name &amp; "= ???".
    ''' </summary>
    Public Function BLKTKuerzel(ByVal theCountry As String, ByVal strBLKTName As String) As String
        Dim strLine As String
        Dim strRet As String = strBLKTName & "= ???"
        Dim arrTMP() As String
        Dim blnFound As Boolean = False

        On Error Resume Next

        If theCountry = "DE" Then
            arrTMP = arrBLKuerzelDE
        ElseIf theCountry = "AT" Then
            arrTMP = arrBLKuerzelAT
        Else
            arrTMP = arrKTKuerzelCH
        End If
        For Each strLine In arrTMP
            If strLine.Contains(strBLKTName) Then
                strRet = Split(strLine, ";")(0)
                blnFound = True
                Exit For
            End If
        Next strLine
        If Not blnFound And theCountry = "CH" Then
            strRet = Left(strBLKTName, 2).ToUpper
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Reloads arrFeiertage for strLand. It reads that country's section through ReadINICode,
    ''' computes every rule for intYear, or for intYear-1 to intYear+1 when ThisCurrNext is set, and
    ''' sorts the result by SortKey.
    ''' </summary>
    Public Sub FeiertageLaden(ByVal strLand As String, ByVal intYear As Integer, Optional ThisCurrNext As Boolean = False)
        Dim aktZeile As String
        Dim aktZeiteinheit As String
        Dim intY As Integer
        Dim intC As Integer
        Dim intI As Integer
        Dim intM As Integer
        Dim strDateKey As String
        Dim arrLines As Object = Nothing
        Dim arrValues(,) As String = New String(0, 0) {}

        On Error Resume Next

        ' Year 0 returns before the reset, so the previously loaded holidays stay in place.
        If intYear = 0 Then Exit Sub

        If DoProto Then WriteLOG("Load RLDs for " & intYear.ToString & ", CurrYear=" & CurrYear.ToString & "...", False, 0)

        ' The reset happens before reading, so an empty or failed load leaves only the empty slot
        ' 0 and cntFeiertage at 0.
        Erase arrFeiertage
        cntFeiertage = 0
        ReDim arrFeiertage(cntFeiertage)
        Call ReadINICode(strLand, arrLines)
        ' arrLines(0) is empty when the section was not found or starts with a blank line, and
        ' then nothing is loaded.
        If arrLines(0) <> "" Then
            If ThisCurrNext Then
                intM = intYear - 1
                intY = intYear + 1
            Else
                intM = intYear
                intY = intM
            End If
            For intC = intM To intY
                arrValues = SplitINICode(arrLines, intC)
                For intI = 0 To UBound(arrValues, 1)
                    aktZeile = arrValues(intI, 0)
                    If Trim(aktZeile) = "" Then
                        Continue For
                    Else
                        aktZeiteinheit = arrValues(intI, 1)
                        ' Turns the "MMdd" key into "dd.MM.yyyy" for MyDT2UserDT. Example: "1003"
                        ' in 2024 gives "03.10.2024".
                        strDateKey = Right(aktZeiteinheit, 2) & "." & Left(aktZeiteinheit, 2) & "." & intC
                        cntFeiertage = cntFeiertage + 1
                        ReDim Preserve arrFeiertage(cntFeiertage)
                        With arrFeiertage(cntFeiertage)
                            .SortKey = aktZeiteinheit
                            .Land = strLand
                            .Bundesland = arrValues(intI, 2)
                            .Bezeichnung = aktZeile
                            .Termin = MyDT2UserDT(strDateKey)
                        End With
                    End If
                Next intI
            Next intC
            ' SortKey holds only month and day, so with three years loaded the entries are ordered
            ' by day of year across all years, not year by year.
            Call QuickSortFeiertage(arrFeiertage, 1, cntFeiertage)
        End If
    End Sub

    ''' <summary>
    ''' Converts "dd.MM.yyyy" or "dd.MM.yyyy HH:mm:ss" into the current culture's short date
    ''' pattern; any time part is dropped.
    ''' </summary>
    Public Function MyDT2UserDT(strDatetime As String) As String
        On Error Resume Next

        If strDatetime = "" Then Return strDatetime

        strDatetime = strDatetime.Trim

        Dim UserSDF As String = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
        Dim CalSDF As String
        Dim dt As Date

        If strDatetime.Contains(" ") Then
            CalSDF = "dd.MM.yyyy HH:mm:ss"
        Else
            CalSDF = "dd.MM.yyyy"
        End If
        ' Parsing uses the invariant culture, so input must have dots and four-digit years
        ' whatever the user's culture. If parsing fails, On Error Resume Next leaves dt at its
        ' default value, and that value is formatted and returned.
        dt = Date.ParseExact(strDatetime, CalSDF, CultureInfo.InvariantCulture, DateTimeStyles.None)

        Return dt.ToString(UserSDF)
    End Function

    Public Sub FerienLaden(ByVal strLand As String)
        Dim intLine As Integer
        Dim intTerm As Integer
        Dim aktZeile As String
        Dim arrValues As Object = Nothing
        Dim arrLines As Object = Nothing
        Dim arrTerms As Object = Nothing
        Dim strFerienFile As String = AppDataPath() & "FF.dat"
        Dim strAllValues As String = ""
        Dim strHelpString As String
        Dim aktST As Date
        Dim aktEN As Date

        On Error Resume Next

        If DoProto Then WriteLOG("Load HLDs for " & CurrYear.ToString & "...", False, 0)

        If File.Exists(strFerienFile) Then
            strHelpString = LoadTextFile(strFerienFile, Nothing, System.Text.Encoding.Default)
            arrValues = Split(strHelpString, vbCrLf)
            aktZeile = StrFromBase64(arrValues(0))
            MinJahrFerien = Split(aktZeile, ",")(0)
            MaxJahrFerien = Split(aktZeile, ",")(1)
            Select Case strLand
                Case "DE"
                    strAllValues = StrFromBase64(arrValues(1))
                Case "AT"
                    strAllValues = StrFromBase64(arrValues(2))
                Case "CH"
                    strAllValues = StrFromBase64(arrValues(3))
            End Select
        Else
            Select Case strLand
                Case "DE"
                    strAllValues = My.Resources.Ferien_DE
                Case "AT"
                    strAllValues = My.Resources.Ferien_AT
                Case "CH"
                    strAllValues = My.Resources.Ferien_CH
            End Select
        End If

        ' The line separator is detected once per text: CRLF first, then CR, then LF.
        If strAllValues.Contains(vbCrLf) Then
            arrLines = Split(strAllValues, vbCrLf)
        ElseIf strAllValues.Contains(vbCr) Then
            arrLines = Split(strAllValues, vbCr)
        Else
            arrLines = Split(strAllValues, vbLf)
        End If
        ' Cleared before parsing, so an empty source leaves cntFerien at 0 with only slot 0.
        cntFerien = 0
        Erase arrFerien
        ReDim arrFerien(cntFerien)
        For intLine = 0 To UBound(arrLines)
            aktZeile = Trim(arrLines(intLine))
            If aktZeile = "" Or aktZeile.StartsWith(";") Then
                Continue For
            End If

            arrValues = Split(aktZeile, "|")

            cntFerien = cntFerien + 1
            ReDim Preserve arrFerien(cntFerien)
            With arrFerien(cntFerien)
                .Land = arrValues(0)
                aktZeile = arrValues(1)
                ' For Switzerland the region field starts with the canton code. Its first two
                ' characters are upper-cased and the part before the first comma becomes
                ' BLKTKuerzel; other countries map the region name to a code through BLKTKuerzel.
                If strLand = "CH" Then
                    Mid(aktZeile, 1, 2) = UCase(Mid(aktZeile, 1, 2))
                End If
                .Bundesland = aktZeile
                If strLand = "CH" Then
                    aktZeile = Trim(Split(aktZeile, ",")(0))
                    .BLKTKuerzel = aktZeile
                Else
                    .BLKTKuerzel = BLKTKuerzel(strLand, aktZeile)
                End If
                .Bezeichnung = arrValues(2)
                aktZeile = arrValues(3)
                ' Dates are comma-separated, each a single day or a "start-end" range. MyDT2UserDT
                ' returns a string in the user's format, which is converted back to Date under the
                ' current culture, and ranges are written as "dd.MM.yyyy~dd.MM.yyyy". Example:
                ' "01.04.2024-12.04.2024" becomes "01.04.2024~12.04.2024".
                If aktZeile.Contains(",") Then
                    arrValues = Split(aktZeile, ",")
                    For intTerm = 0 To UBound(arrValues)
                        aktZeile = arrValues(intTerm)
                        If aktZeile.Contains("-") Then
                            arrTerms = Split(aktZeile, "-")
                            aktST = MyDT2UserDT(arrTerms(0))
                            aktEN = MyDT2UserDT(arrTerms(1))
                            aktZeile = aktST.ToString("dd.MM.yyyy") & "~" & aktEN.ToString("dd.MM.yyyy")
                            .Termine &= aktZeile & ","
                        Else
                            .Termine &= MyDT2UserDT(aktZeile) & ","
                        End If
                    Next intTerm
                Else
                    If aktZeile.Contains("-") Then
                        arrTerms = Split(aktZeile, "-")
                        aktST = MyDT2UserDT(arrTerms(0))
                        aktEN = MyDT2UserDT(arrTerms(1))
                        aktZeile = aktST.ToString("dd.MM.yyyy") & "~" & aktEN.ToString("dd.MM.yyyy")
                        .Termine &= aktZeile & ","
                    Else
                        ' A lone date without a comma is stored exactly as MyDT2UserDT returns it,
                        ' in the user's short date format.
                        .Termine = MyDT2UserDT(aktZeile)
                    End If
                End If

                ' Removes the separators appended after each entry.
                While .Termine.EndsWith(",")
                    .Termine = Left(.Termine, Len(.Termine) - 1)
                End While
            End With
        Next intLine
    End Sub

    Public Sub CreateDATFile()
        Dim strFolder As String = "D:\VS\_VSShared_\Ferien und Feiertage\"
        Dim fn As String
        Dim strSaveTo As String = ""
        Dim arrCountries() As String = {"DE", "AT", "CH"}
        Dim country As String
        Dim strLines As String = ""
        Dim strDefMSG As String = ""

        On Error Resume Next

        strSaveTo = StrToBase64(MinJahrFerien & "," & MaxJahrFerien) & vbCrLf
        For Each country In arrCountries
            Select Case country
                Case "DE"
                    strLines = My.Resources.Ferien_DE
                Case "AT"
                    strLines = My.Resources.Ferien_AT
                Case "CH"
                    strLines = My.Resources.Ferien_CH
            End Select
            strLines = StrToBase64(strLines)
            strSaveTo &= strLines & vbCrLf
        Next

        strDefMSG = My.Resources.Feiertage
        strDefMSG = StrToBase64(strDefMSG)
        strSaveTo &= strDefMSG
        fn = strFolder & "FF.dat"
        SaveTextFile(strSaveTo, fn, System.Text.Encoding.Default)

        MsgBoxInfo("DAT file created...", "", 0, Nothing, "", False)
        runURL(strFolder, ProcessWindowStyle.Normal, False)
    End Sub

    ''' <summary>
    ''' Sorts arrFTs(Low..High) in place by SortKey with a recursive quicksort around the middle
    ''' element's key. The array reference is passed ByVal, so the caller's array is the one
    ''' rearranged. Callers pass 1 and the count because slot 0 is unused; the result is always
    ''' True.
    ''' </summary>
    Public Function QuickSortFeiertage(ByVal arrFTs() As tFeiertage, ByVal Low As Integer, ByVal High As Integer) As Boolean
        Dim LeftIdx As Integer
        Dim RightIdx As Integer
        Dim Middle As Object
        Dim tempSwap As Object
        Dim blnDone As Boolean

        If High > Low Then
            Middle = arrFTs((Low + High) \ 2).SortKey
            LeftIdx = Low
            RightIdx = High

            ' The indexes move inward until both sit on keys on the wrong side of the pivot, which
            ' are then swapped. After the loop RightIdx is below LeftIdx, and the two ranges are
            ' sorted separately.
            Do While LeftIdx <= RightIdx
                If arrFTs(LeftIdx).SortKey >= Middle And arrFTs(RightIdx).SortKey <= Middle Then
                    tempSwap = arrFTs(LeftIdx)
                    arrFTs(LeftIdx) = arrFTs(RightIdx)
                    arrFTs(RightIdx) = tempSwap
                    LeftIdx = LeftIdx + 1
                    RightIdx = RightIdx - 1
                Else
                    If arrFTs(LeftIdx).SortKey < Middle Then
                        LeftIdx = LeftIdx + 1
                    End If
                    If arrFTs(RightIdx).SortKey > Middle Then
                        RightIdx = RightIdx - 1
                    End If
                End If
            Loop
            blnDone = QuickSortFeiertage(arrFTs, Low, RightIdx)
            blnDone = QuickSortFeiertage(arrFTs, LeftIdx, High)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns one of four marking colours for ColorIdx 0 to 3 and white for any other index.
    ''' </summary>
    Public Function GetMarkColor(ByVal ColorIdx As Integer) As Color
        On Error Resume Next

        Dim MarkColor As Color = System.Drawing.Color.White
        Select Case ColorIdx
            Case 0
                MarkColor = Color.FromArgb(166, 202, 240)
            Case 1
                MarkColor = Color.FromArgb(226, 239, 218)
            Case 2
                MarkColor = Color.FromArgb(251, 229, 213)
            Case 3
                MarkColor = Color.FromArgb(255, 245, 214)
        End Select

        Return MarkColor
    End Function

    ''' <summary>
    ''' Computes Gregorian Easter Sunday. m and n are century corrections, d and e give the day
    ''' offset from 22 March, and DateSerial rolls days past 31 into April. Example: for 2024,
    ''' century 20 gives m = 24 and n = 19; a = 10, b = 0 and c = 1 give d = 4 and e = 5, so day 31,
    ''' which is 31 March 2024.
    ''' </summary>
    Public Function EasterSunday(ByVal y As Integer) As Date
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer

        If y < 1583 Or y > 8202 Then 'the algorithm doesn't work for dates before around 1583
            Err.Raise(5) 'will raise an "Invalid Procedure Call" error for years that are out of range
        End If

        Dim century As Integer = y \ 100
        Dim quadCentury As Integer = y \ 400
        Dim m As Integer = 15 + century - quadCentury - (8 * century + 13) \ 25
        Dim n As Integer = 6 + century - quadCentury - 2

        a = y Mod 19
        b = y Mod 4
        c = y Mod 7
        d = (19 * a + m) Mod 30
        e = (2 * b + 4 * c + 6 * d + n) Mod 7
        Dim day As Integer = 22 + d + e
        ' Day 57 would be 26 April and day 56 would be 25 April; these two corrections move such
        ' dates one week earlier.
        If day = 57 Then
            day = day - 7 'Gregorian calendar exception
        ElseIf day = 56 And a > 10 And d = 28 Then
            day = day - 7
        End If

        EasterSunday = DateSerial(y, 3, day)
    End Function

    ''' <summary>
    ''' Finds a weekday in month mon of year y. Weekday, with wday Mod 7 + 1 as first day of the
    ''' week, makes 7 - firstDoW fall on one of days 1 to 7. To that, ord - 1 whole weeks are added,
    ''' plus the weeks DateDiff counts between day 1 and day start.
    ''' </summary>
    Public Function FirstXofY(ByVal y As Integer, ByVal mon As Integer, ByVal wday As Integer, Optional ByVal ord As Integer = 1, Optional ByVal start As Integer = 1) As Date
        '"wday should be a number between zero and six that indicates what day of the week is needed, where zero represents Sunday, one represents Monday, etc).  
        'ord specifies what occurence of "wday" is needed (first Monday, second Monday, etc).  
        'If "start" is greater than 1, that occurrence of "wday is returned instead of the first of the month.  
        Dim firstDoW As Integer, dayoffset As Integer, toskip As Integer, wkstoskip As Long

        firstDoW = Weekday(DateSerial(y, mon, 1), wday Mod 7 + 1) 'add 1 because VB counts the first day of the week as 1, but I'm counting the first day of the week as zero to make the input easier to enter. 
        dayoffset = 7 - firstDoW
        toskip = (ord - 1) * 7
        ' DateDiff with "ww" counts week boundaries crossed between the two dates, not whole
        ' seven-day spans, so start = 1 adds nothing.
        wkstoskip = DateDiff("ww", DateSerial(y, mon, 1), DateSerial(y, mon, start))
        ' DateSerial accepts day numbers beyond the month's length and rolls into the next month,
        ' so an occurrence the month does not have returns a date in the following month.
        FirstXofY = DateSerial(y, mon, 1 + dayoffset + toskip + wkstoskip * 7)
    End Function

    ''' <summary>
    ''' Turns a 15-character holiday code into a date in year yr, or the current year when yr is 0.
    ''' Characters 1-2 are the type, 3-5 a day or day count, 6-7 the month, 8-9 an ordinal or week
    ''' count, 10 a weekday, 11 a sign flag, 12 a sub-type and 13-14 a start day. Any other length
    ''' returns 1 January 4501.
    ''' </summary>
    Public Function INICodeToDate(ByVal INICode As String, Optional ByVal yr As Integer = 0) As Date
        Dim intTYP As Integer ' Feiertagstyp (1...5)
        Dim intDT1 As Integer ' Datumsteil_1
        Dim intDT2 As Integer ' Datumsteil_2
        Dim intMON As Integer ' Monat
        Dim intDS1 As Integer ' Datumsteil_Spez_1
        Dim intDS2 As Integer ' Datumsteil_Spez_2
        Dim intDS3 As Integer ' Datumsteil_Spez_3
        Dim intDS4 As Integer ' Datumsteil_Spez_4

        Dim dt As Date = Nothing ' Ergebnis

        If Len(INICode) <> 15 Then
            Return New Date(4501, 1, 1)
        End If

        If yr = 0 Then
            yr = Now.Year
        End If

        ' The Mid results are converted to Integer implicitly, so a non-numeric part raises a
        ' conversion error to the caller.
        intTYP = Left(INICode, 2)
        intDT1 = Mid(INICode, 3, 3)
        intMON = Mid(INICode, 6, 2)
        intDT2 = Mid(INICode, 8, 2)
        intDS1 = Mid(INICode, 10, 1)
        intDS2 = Mid(INICode, 11, 1)
        intDS3 = Mid(INICode, 12, 1)
        intDS4 = Mid(INICode, 13, 2)
        ' A type outside 1 to 5 leaves dt at its default Date value.
        Select Case intTYP
            Case 1 ' - Typ 1: xy.Monat des Jahres
                dt = DateSerial(yr, intMON, intDT1)
            Case 2 ' - Typ 2 (relativ zu Ostersonntag): + / - x Tage
                ' A sign digit of 0 means "before" and becomes -1; any other digit multiplies the
                ' count as it is. Example: count 002 with sign 0 gives two days before Easter
                ' Sunday, and count 039 with sign 1 gives thirty-nine days after.
                If intDS2 = 0 Then intDS2 = -1
                dt = DateAdd(DateInterval.Day, intDT1 * intDS2, EasterSunday(yr))
            Case 3 ' - Typ 3: Monat, Wochentag, ord. Nummer
                ' Ordinals 1 to 5 pick that occurrence. Ordinal 6 or more means the last one,
                ' found seven days before the first match in the next month; for December, month
                ' 13 rolls into January of the next year through DateSerial.
                If intDT2 < 6 Then
                    dt = FirstXofY(yr, intMON, intDS1, intDT2)
                Else
                    dt = DateAdd(DateInterval.Day, -7, FirstXofY(yr, intMON + 1, intDS1))
                End If
            Case 4 ' - Typ 4: Monat, Wochentag, x.Wochentag des angegebenen Monats
                ' With sign 0, it takes the first match on or after day intDT1 and goes back
                ' intDT2 weeks; otherwise it takes the intDT2-th match counted from day intDT1.
                If intDS2 = 0 Then
                    dt = DateAdd(DateInterval.Day, 0 - intDT2 * 7, FirstXofY(yr, intMON, intDS1, 1, intDT1))
                Else
                    dt = FirstXofY(yr, intMON, intDS1, intDT2, intDT1)
                End If
            Case 5 ' - Typ 5: Tage vor bzw. nach einem bestimmten Datum (aktueller Monat)
                If intDS2 = 0 Then intDS2 = -1
                ' Sub-type 0 starts from the first match from day intDS4 moved back intDT2 weeks.
                ' Sub-type 1 starts from the intDT2-th match from day intDS4, and sub-type 2 from
                ' the intDT2-th match from day 1. Each is then shifted intDT1 days in the signed
                ' direction; other sub-types leave dt at its default.
                Select Case intDS3
                    Case 0 ' vor / nach einem Datum bezogen auf Monatsanfang
                        dt = DateAdd(DateInterval.Day, 0 - intDT2 * 7 + intDS2 * intDT1, FirstXofY(yr, intMON, intDS1, 1, intDS4))
                    Case 1 ' vor / nach einem Datum bezogen auf Wochentag
                        dt = DateAdd(DateInterval.Day, intDS2 * intDT1, FirstXofY(yr, intMON, intDS1, intDT2, intDS4))
                    Case 2 ' vor / nach einem Datum bezogen auf Monatsende
                        dt = DateAdd(DateInterval.Day, intDS2 * intDT1, FirstXofY(yr, intMON, intDS1, intDT2, 1))
                End Select
        End Select

        Return dt
    End Function

    Public Sub ReadINICode(ByVal strSection As String, ByRef aOutputArray As String())
        ' ------------------------------------------------------------------------------------------------------------------------
        ' --- Name:        ReadINICode
        ' --- Zweck:       Einlesen einer Section aus dem Code
        ' --- Parameter:   strSection:         Name des INI-Bereichs
        ' ---              aOutputArray:       Output-Array
        ' ------------------------------------------------------------------------------------------------------------------------
        Dim arrLines As Object
        Dim i As Integer
        Dim j As Integer
        Dim fn As String = AppDataPath() & "FF.dat"
        Dim strAllValues As String
        Dim CodeFound As Boolean = False

        On Error Resume Next

        If File.Exists(fn) Then
            strAllValues = LoadTextFile(fn, Nothing, System.Text.Encoding.Default)
            arrLines = Split(strAllValues, vbCrLf)
            strAllValues = StrFromBase64(arrLines(4))
        Else
            strAllValues = My.Resources.Feiertage
        End If
        If strAllValues.Contains(vbCrLf) Then
            arrLines = Split(strAllValues, vbCrLf)
        ElseIf strAllValues.Contains(vbCr) Then
            arrLines = Split(strAllValues, vbCr)
        Else
            arrLines = Split(strAllValues, vbLf)
        End If
        strAllValues = ""
        ' Scanning stops at the first blank line, so a section after a blank line is not found. A
        ' matched section runs until the next line starting with "[", or to the end of the text
        ' when it is the last one.
        For i = 0 To UBound(arrLines)
            If Trim(arrLines(i)) = "" Then
                Exit For
            Else
                If arrLines(i) = "[" & strSection & "]" Then
                    For j = i + 1 To UBound(arrLines)
                        If Left(arrLines(j), 1) = "[" Then
                            CodeFound = True
                            Exit For
                        Else
                            strAllValues = strAllValues & arrLines(j) & vbCrLf
                        End If
                    Next j
                End If
            End If
            If CodeFound Then Exit For
        Next i
        ' Each collected line ends with CRLF, so the array ends with an empty element, which
        ' SplitINICode takes as the end of the data.
        aOutputArray = Split(strAllValues, vbCrLf)
    End Sub

    ''' <summary>
    ''' Parses lines of the form "Name=code|regions" into rows of name, the "MMdd" of the code's
    ''' date in aYear, and regions. Rows stop at the first blank line, and unused rows stay Nothing,
    ''' which FeiertageLaden skips because Trim of Nothing gives an empty string. Any error shows a
    ''' message box and returns Nothing.
    ''' </summary>
    Public Function SplitINICode(ByRef arrInput As Object, ByVal aYear As Integer) As String(,)
        Dim i As Integer
        Dim aktZeile As String
        Dim arrValues As Object
        Dim aktBL As String
        Dim z As Long
        Dim arrOutput(,) As String = New String(0, 0) {}

        On Error GoTo e1

        z = UBound(arrInput)
        ReDim arrOutput(z, 2)
        For i = 0 To z
            aktZeile = Trim(arrInput(i))
            If aktZeile = "" Then Exit For
            arrValues = Split(aktZeile, "|")
            aktZeile = arrValues(0)
            aktBL = arrValues(1)
            ' Everything before the first "=" is the holiday name and everything after it is the
            ' code passed to INICodeToDate.
            arrOutput(i, 0) = Left(aktZeile, InStr(aktZeile, "=", CompareMethod.Binary) - 1)
            arrOutput(i, 1) = Format(INICodeToDate(Mid(aktZeile, InStr(aktZeile, "=", CompareMethod.Binary) + 1, Len(aktZeile)), aYear), "MMdd")
            arrOutput(i, 2) = aktBL
        Next i
        Return arrOutput
e0:
        Exit Function

e1:
        MsgBox("Fehler in Split " & vbCr &
            "Nummer " & Err.Number & ":" & vbCr & Err.Description,
            MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, txtTitel)
        SplitINICode = Nothing
        Resume e0
    End Function

    ''' <summary>
    ''' Enters the holidays chosen in the dialog for the years intVon to intBis into the calendars
    ''' (OK of ucFFAss); the free edition fills one calendar and none on Exchange. Returns the count.
    ''' </summary>
    Public Function FerienFeiertageEintragen(ByVal intVon As Integer, ByVal intBis As Integer) As Integer
        Dim intCount As Integer = 0
        Dim strFehlt As String = ""
        Dim lstPro As New List(Of String)
        Dim frmInfo As New frmInfoBar

        Try
            frmInfo.lblInfo.Text = "Ferien und Feiertage werden eingetragen..."
            frmInfo.Show()
            DoEvents()

            For Each strMode As String In {"Ferien", "Feiertage"}
                ' Each mode runs only when its setting is "1", which is also the default.
                If GetSetting("DranoNia", "OlFeiertage", strMode, "1") <> "1" Then Continue For

                ' Kalender: gespeicherte Pfade, sonst der Standardkalender; öffentliche Ordner nur in der Pro-Version
                Dim lstKals As New List(Of RDOFolder)
                Dim strKals As String = GetSetting("DranoNia", "OlFeiertage", "lst" & strMode & "Kals", "")
                ' With no stored list, the default calendar folder is used; Split then yields one
                ' empty string, which is skipped.
                If strKals = "" Then lstKals.Add(gobjRDO.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar))
                For Each strKal As String In Split(strKals, ";")
                    If strKal = "" Then Continue For
                    Dim objKal As RDOFolder = Nothing
                    ' A path that cannot be resolved leaves objKal as Nothing, and it is reported
                    ' after all folders are processed.
                    Try
                        objKal = gobjRDO.GetFolderFromPath(strKal)
                    Catch ex As Exception
                    End Try
                    ' In the free edition, Exchange stores and every folder after the first are
                    ' refused and only collected for the later upgrade notice. The check uses
                    ' lstKals.Count, so a default folder added above also counts as the first.
                    If objKal Is Nothing Then
                        strFehlt &= vbCrLf & strKal
                    ElseIf GratisVers And (objKal.Store.StoreKind = TxStoreKind.skPrimaryExchangeMailbox Or
                        objKal.Store.StoreKind = TxStoreKind.skDelegateExchangeMailbox Or
                        objKal.Store.StoreKind = TxStoreKind.skPublicFolders) Then
                        lstPro.Add("Zugriff auf Exchange Server wird von dieser Version nicht unterstützt...")
                    ElseIf GratisVers And lstKals.Count >= 1 Then
                        lstPro.Add("In dieser Version wird nur ein Kalenderordner unterstützt...")
                    Else
                        lstKals.Add(objKal)
                    End If
                Next
                ' Public-folder calendars are added only when enabled for this mode and not in the
                ' free edition; each top-level public folder whose default item type is
                ' appointment is taken.
                If GetSetting("DranoNia", "OlFeiertage", strMode & "ToPFs", "0") = "1" And Not GratisVers Then
                    For Each objStore As RDOStore In gobjRDO.Stores
                        If objStore.StoreKind <> TxStoreKind.skPublicFolders Then Continue For
                        For Each objKal As RDOFolder In objStore.IPMRootFolder.Folders
                            If objKal.DefaultItemType = rdoItemType.olAppointmentItem Then lstKals.Add(objKal)
                        Next
                    Next
                End If
                Dim strKats As String = GetSetting("DranoNia", "OlFeiertage", "lst" & strMode & "Kats", "")
                Dim blnPrivat As Boolean = (GetSetting("DranoNia", "OlFeiertage", IIf(strMode = "Ferien", "HLDsPrivate", "RLDsPrivate"), "0") = "1")

                ' Land und Bundesland/Kanton wie im Dialog: ohne gespeicherten Namen gilt der erste Eintrag
                Dim strLand As String = GetSetting("DranoNia", "OlFeiertage", "Country" & strMode, "DE")
                ' FerienLaden runs in both modes because the default region name below is read
                ' from arrFerien(1), the first loaded holiday-period entry.
                FerienLaden(strLand)
                Dim strKuerzel As String = BLKTKuerzel(strLand, GetSetting("DranoNia", "OlFeiertage", strLand & strMode & "/BLKT", arrFerien(1).Bundesland))

                ' Termine sammeln: Bezeichnung, erster und letzter Tag
                Dim lstTermine As New List(Of Tuple(Of String, Date, Date))
                If strMode = "Ferien" Then
                    For intF As Integer = 1 To cntFerien
                        ' Each Termine entry is "start~end" or a single date; taking the last part
                        ' through UBound makes a single date both start and end. Periods are
                        ' selected only by the year of their first day.
                        If arrFerien(intF).BLKTKuerzel <> strKuerzel Then Continue For
                        For Each strTermin As String In Split(arrFerien(intF).Termine, ",")
                            Dim arrTmp() As String = Split(strTermin, "~")
                            Dim datStart As Date = arrTmp(0)
                            If datStart.Year >= intVon And datStart.Year <= intBis Then
                                lstTermine.Add(Tuple.Create(arrFerien(intF).Bezeichnung, datStart, CDate(arrTmp(UBound(arrTmp)))))
                            End If
                        Next
                    Next
                Else
                    Dim strFTs As String = GetSetting("DranoNia", "OlFeiertage", strLand & "/InclFTs", "")
                    For intYear As Integer = intVon To intBis
                        FeiertageLaden(strLand, intYear, False)
                        ' When no list is stored, the included list is computed once from the
                        ' first year's data and then reused for the later years.
                        If strFTs = "" Then strFTs = GetInclFTs(strKuerzel)
                        For intF As Integer = 1 To cntFeiertage
                            ' Appending ";" on both sides matches whole names, so a holiday whose
                            ' name is a prefix of another's does not match the longer name.
                            If (strFTs & ";").Contains(arrFeiertage(intF).Bezeichnung & ";") Then
                                lstTermine.Add(Tuple.Create(arrFeiertage(intF).Bezeichnung, CDate(arrFeiertage(intF).Termin), CDate(arrFeiertage(intF).Termin)))
                            End If
                        Next
                    Next
                End If

                ' ganztägige Termine eintragen
                For Each objKal As RDOFolder In lstKals
                    For Each objTermin In lstTermine
                        Dim objAppt As Object = objKal.Items.Add("IPM.Appointment")
                        objAppt.Subject = objTermin.Item1
                        objAppt.Start = objTermin.Item2.Date
                        ' All-day appointments end at midnight after the last day, so a period
                        ' from 01.04 to 12.04 gets Start 01.04 and End 13.04.
                        objAppt.End = objTermin.Item3.Date.AddDays(1)
                        objAppt.AllDayEvent = True
                        If blnPrivat Then objAppt.Sensitivity = 2
                        For Each strKat As String In Split(strKats, ";")
                            If Trim(strKat) <> "" Then AddCategory(objAppt, Trim(strKat))
                        Next
                        objAppt.Save()
                        ' The count is per appointment written, so the same date in two calendars
                        ' counts twice.
                        intCount += 1
                    Next
                Next
            Next
        Catch ex As Exception
            ' An error ends the whole run but is only logged. The info bar is closed in Finally,
            ' and the messages below still report the count reached so far.
            WriteLOG("! FerienFeiertageEintragen: " & ex.Message, False, 0)
        Finally
            frmInfo.Close()
        End Try

        If strFehlt <> "" Then MsgBoxError("Folgende Kalender wurden nicht gefunden:" & strFehlt, "", "", False)
        If lstPro.Count > 0 Then InfoProVersion(Join(lstPro.Distinct.ToArray, vbCrLf), False, "")
        MsgBoxInfo(intCount & " Termine wurden eingetragen.", "", 0, Nothing, "", False)
        Return intCount
    End Function

End Module
