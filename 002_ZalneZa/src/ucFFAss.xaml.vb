' The control collects the options for inserting school holidays and public holidays: a year
' range, which of the two kinds to insert, whether to mark them private and whether to also put
' them into public folders. On initialization it sets up the shared options control and fills both
' year combos. It then restores every choice from the "DranoNia"/"OlFeiertage" settings section,
' keeping Startup True meanwhile so the change handlers do not write the restored values straight
' back. After that, each checkbox and year handler saves its own value as soon as it changes. The
' host that listens to DoInsert and CloseForm does the inserting and the closing.
#Region "Imports..."
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Threading
Imports System.Globalization
Imports SyleNo
Imports Redemption
#End Region

Public Class ucFFAss

    ' Events and Declarations
    Public Event CloseForm()
    ''' <summary>
    ''' Raised by the OK button. The control itself inserts nothing.
    ''' </summary>
    Public Event DoInsert()

    Public MyForm As frmFFAssWPF = Nothing
    ''' <summary>
    ''' Assigning IsChecked or Text during loading fires the Checked, Unchecked and SelectionChanged
    ''' handlers. While this is True they skip saving, and the year handler skips everything.
    ''' </summary>
    Private Startup As Boolean = True

    Private Sub ucFFAss_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized

        Dim StartYear As Integer = 0
        Dim StartYearTo As Integer = 0
        Dim strTemp As String
        Dim intTemp As Integer

        Startup = True

        ' Vorbelegungen ucCommonOptions
        With ucCommOptions
            ' App and section names match the keys read further down with GetSetting. InitUC is
            ' called only after every property has been assigned.
            .txtApp = "DranoNia"
            .txtSect = "OlFeiertage"
            .txtCommSect = "OlFeiertage"
            .IsMultiLanguage = False
            .AppDataPath = AppDataPath()
            .MyForm = Me
            .gobjApplication = gobjApplication
            .InitUC()
        End With

        ' String Grouping
        cbHLDsPrivate.Content = String.Format(My.Resources.ucFFAssRes.txtMarkPrivate, My.Resources.ucFFAssRes.txtHolidays)
        ' One format pattern serves both labels; only the kind of day put into it differs.
        cbRLDsPrivate.Content = String.Format(My.Resources.ucFFAssRes.txtMarkPrivate, My.Resources.ucFFAssRes.txtRedLetterDays)

        ' Werte Initialisieren
        clYearFrom.Items.Clear()
        clYearTo.Items.Clear()

        ' combos with years
        For intTemp = MinJahrFerien To MaxJahrFerien
            clYearFrom.Items.Add(intTemp)
            clYearTo.Items.Add(intTemp)
        Next

        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="JahrVon", _
                             Default:=MinJahrFerien.ToString)
        StartYear = CInt(strTemp)
        ' The start year is never below MinJahrFerien and never in the past. For example, a stored
        ' 2019 read in 2025 becomes 2025.
        If StartYear < MinJahrFerien Then StartYear = MinJahrFerien
        If StartYear < Now.Year Then StartYear = Now.Year
        clYearFrom.Text = StartYear.ToString

        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="JahrBis", _
                             Default:=MaxJahrFerien.ToString)
        StartYearTo = CInt(strTemp)
        ' The end year is capped at MaxJahrFerien and never precedes the start year. For example,
        ' a stored 2024 against a start of 2025 becomes 2025.
        If StartYearTo > MaxJahrFerien Then StartYearTo = MaxJahrFerien
        If StartYearTo < StartYear Then StartYearTo = StartYear
        clYearTo.Text = StartYearTo.ToString

        ' Reads the combo rather than StartYear, so CurrYear gets the start year after clamping.
        CurrYear = CInt(clYearFrom.Text)

        ' All three country settings fall back to "DE" when nothing is stored, and they go into
        ' shared variables instead of controls.
        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="Country", _
                             Default:="DE")
        ' Standard: Deutschland
        CurrCountry = strTemp

        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="CountryFerien", _
                             Default:="DE")
        ' Standard: Deutschland
        CurrCountryFerien = strTemp

        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="CountryFeiertage", _
                             Default:="DE")
        ' Standard: Deutschland
        CurrCountryFeiertage = strTemp

        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="Ferien", _
                             Default:="1")
        ' Flags are stored as "1" or "0", and only an exact "1" counts as checked. Holidays and
        ' public holidays default to on, the other options to off.
        cbFerien.IsChecked = (strTemp = "1")
        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="Feiertage", _
                             Default:="1")
        cbFeiertage.IsChecked = (strTemp = "1")
        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="HLDsPrivate", _
                             Default:="0")
        cbHLDsPrivate.IsChecked = (strTemp = "1")
        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="RLDsPrivate", _
                             Default:="0")
        cbRLDsPrivate.IsChecked = (strTemp = "1")
        strTemp = GetSetting(appName:="DranoNia", _
                             Section:="OlFeiertage", _
                             Key:="FerienToPFs", _
                             Default:="0")
        cbFerienToPFs.IsChecked = (strTemp = "1")

        strTemp = GetSetting(appName:="DranoNia", _
                              Section:="OlFeiertage", _
                              Key:="FeiertageToPFs", _
                              Default:="0")
        cbFeiertageToPFs.IsChecked = (strTemp = "1")

        ' Mode
        ucCalendarsHLDs.Mode = "HLD"
        ucCategoriesHLDs.Mode = "HLD"
        ucCountryStateHLDs.Mode = "HLD"
        ucCalendarsRLDs.Mode = "RLD"
        ucCategoriesRLDs.Mode = "RLD"
        ucCountryStateRLDs.Mode = "RLD"

        ' Cleared last, so every restore above ran with saving suppressed.
        Startup = False

    End Sub

#Region "Main Handlers..."

    ' regMain selection changed
    Private Sub regMain_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles regMain.SelectionChanged

        ' Index 1 is the second tab, where OK disappears. Hidden rather than Collapsed keeps its
        ' space in the layout.
        btnOk.Visibility = IIf(regMain.SelectedIndex = 1, Visibility.Hidden, Visibility.Visible)

    End Sub

#End Region

#Region "Page Options Controls..."

    ' UcCommonOptions
    Private Sub UcCommOptions_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles ucCommOptions.Loaded


    End Sub
    ' -> Sprache geändert
    Private Sub ucCommOptions_ucCO_LanguageChanged(intCurrLang As Integer, strLangCode As String) Handles ucCommOptions.ucCO_LanguageChanged

        ' Sprache ist direkt umschaltbar
        SaveSetting("DranoNia", "OlFeiertage", "CurrLang", intCurrLang.ToString)
        ' The new language is both stored and applied at once to the current thread's culture and
        ' UI culture.
        SaveSetting("DranoNia", "OlFeiertage", "LangCode", strLangCode)
        CurrLang = intCurrLang
        LangCode = strLangCode
        Thread.CurrentThread.CurrentCulture = New CultureInfo(LangCode)
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)

    End Sub

    ' -> Protokolleinstellung geändert
    Private Sub ucCommOptions_ucCO_ProtoSettingsChanged() Handles ucCommOptions.ucCO_ProtoSettingsChanged

        Dim strTemp As String = GetSetting(appName:="DranoNia", _
                                           Section:="OlFeiertage", _
                                           Key:="DoProto", _
                                           Default:="0")
        ' The event carries no value, so the flag is read back from the settings; only a stored
        ' "1" switches logging on.
        DoProto = (strTemp = "1")

    End Sub

    ' -> Info in Liste setzen
    Private Sub ucCommOptions_ucCO_AddInList(strMsg As String) Handles ucCommOptions.ucCO_AddInList

        ' The text goes to the clipboard before the message appears. The note is German when
        ' CurrLang is Deutsch and English otherwise.
        My.Computer.Clipboard.SetText(strMsg)
        Beep()
        MsgBox(strMsg & vbNewLine & _
               IIf(CurrLang = SprachCode.Deutsch, _
                   "Aufstellung wurde in die Zwischenablage kopiert und kann nun in eine Nachricht an den Kundenservice eingefügt werden...", _
                   "List was copied to clipboard and may now be inserted into a mail to customer service..."), _
               vbInformation, _
               txtTitel)

    End Sub

    ' -> LOG Aktionen
    Private Sub ucCommOptions_ucCO_LOGAction(strAction As String) Handles ucCommOptions.ucCO_LOGAction

        ' Matching uses Contains in the order Explorer, Notepad, Clip, Delete, so the first match
        ' wins; an action matching none does nothing.
        If strAction.Contains("LOGExplorer") Then
            ExplorerLOG()
        ElseIf strAction.Contains("LOGNotepad") Then
            NotepadLOG()
        ElseIf strAction.Contains("LOGClip") Then
            CopyLOG()
        ElseIf strAction.Contains("LOGDelete") Then
            DeleteLOG(False)
        End If

    End Sub
    ' -> Log anzeigen
    Private Sub ucCommOptions_ucCO_ShowLog(strFName As String) Handles ucCommOptions.ucCO_ShowLog
        runURL(strFName, ProcessWindowStyle.Normal, False)
    End Sub

#End Region

#Region "BottomPanel Handlers..."

    ' -> Logo/Image Mouse Up Handler
    Private Sub picLogo_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles picLogo.MouseUp

        ' The catalog anchor is the application name in lower case.
        runURL("http://www.vendor-catalog.example/katalog#" & LCase(GetApplicationName()), ProcessWindowStyle.Maximized, False)

    End Sub

    Private Sub btnHelp_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnHelp.Click

        ShowHelp()

    End Sub

    Private Sub btnInfo_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnInfo.Click

        ShowInfo("", "")

    End Sub

    Private Sub btnLicense_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnLicense.Click

        ShowLICDialog(Nothing, False)

    End Sub

    Private Sub btnDone_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnDone.Click

        RaiseEvent CloseForm()

    End Sub

#End Region

#Region "Footer Handlers..."

    Private Sub btnOk_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnOk.Click

        RaiseEvent DoInsert()

    End Sub

    ''' <summary>
    ''' Runs only while the holidays box is checked. It warns when the chosen range reaches outside
    ''' the years for which holiday data exists.
    ''' </summary>
    Public Sub CheckFerienJahre()

        On Error Resume Next

        Dim answer As Integer

        If cbFerien.IsChecked = False Then Exit Sub

        ' The combos list only years inside the range, so this fires for text set in code, such as
        ' the 1980 floor in the year handler. Or evaluates both sides.
        If CInt(clYearFrom.Text) < MinJahrFerien Or CInt(clYearTo.Text) > MaxJahrFerien Then
            answer = MsgBoxEx("Ferientermine liegen in dieser Version für den Zeitraum " & MinJahrFerien & " bis " & MaxJahrFerien & " vor. " & _
                              "Die nächste Aktualisierung erhalten Sie kostenlos im Laufe der nächsten 12 Monate. " & _
                              "Über die Verfügbarkeit informieren wir in unseren kostenlosen Newslettern...", _
                              New Object() {"Gratis-Newsletter abonnieren", "OK"}, _
                              eIcons.vbExclamation, _
                              1, _
                              2, _
                              False, _
                              txtTitel, _
                              "", _
                              "", _
                              -1, _
                              -1, _
                              0, _
                              Nothing, _
                              False, _
                              False, _
                              False)
            ' An answer of 1 opens the newsletter page in a maximized window; any other answer
            ' just closes the message.
            If answer = 1 Then
                runURL("http://www.vendor-home.example/newsletter", ProcessWindowStyle.Maximized, False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' One handler serves both year combos, and sender tells which one changed.
    ''' </summary>
    Private Sub clYearFromTo_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles clYearFrom.SelectionChanged, clYearTo.SelectionChanged

        Dim SelectedYear As String = e.AddedItems(0).ToString

        If Startup Then Exit Sub

        On Error Resume Next

        DoEvents()
        ' sender is typed Object, so this property access is resolved at run time.
        sender.IsDropDownOpen = False

        If sender Is clYearFrom Then
            ' The start year has a floor of 1980. If it passes the end year, the end year follows
            ' it: picking 2027 as start while the end is 2026 sets the end to 2027.
            If CInt(SelectedYear) < 1980 Then
                clYearFrom.Text = "1980"
            End If
            If CInt(clYearTo.Text) < CInt(SelectedYear) Then
                clYearTo.Text = SelectedYear
            End If

            CheckFerienJahre()

            SaveSetting("DranoNia", "OlFeiertage", "JahrVon", SelectedYear)
        Else
            ' The mirror case for the end year: a ceiling of 2099, and the start year is pulled
            ' down to match if it lies later.
            If CInt(SelectedYear) > 2099 Then clYearTo.Text = "2099"
            If CInt(clYearFrom.Text) > CInt(SelectedYear) Then clYearFrom.Text = SelectedYear

            CheckFerienJahre()

            SaveSetting("DranoNia", "OlFeiertage", "JahrBis", SelectedYear)

        End If

    End Sub
    ''' <summary>
    ''' Enabling runs even during startup, so each group's controls match the restored checkboxes.
    ''' OK stays enabled while at least one of the two kinds is chosen.
    ''' </summary>
    Private Sub cbFerienFeiertage_CheckedChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles cbFerien.Checked, cbFeiertage.Checked, cbFerien.Unchecked, cbFeiertage.Unchecked

        Dim Name As String

        cbFerienToPFs.IsEnabled = cbFerien.IsChecked
        ucCalendarsHLDs.IsEnabled = cbFerien.IsChecked
        ucCategoriesHLDs.IsEnabled = cbFerien.IsChecked
        ucCountryStateHLDs.IsEnabled = cbFerien.IsChecked
        cbHLDsPrivate.IsEnabled = cbFerien.IsChecked
        cbFeiertageToPFs.IsEnabled = cbFeiertage.IsChecked
        ucCalendarsRLDs.IsEnabled = cbFeiertage.IsChecked
        ucCategoriesRLDs.IsEnabled = cbFeiertage.IsChecked
        ucCountryStateRLDs.IsEnabled = cbFeiertage.IsChecked
        cbRLDsPrivate.IsEnabled = cbFeiertage.IsChecked
        btnOk.IsEnabled = cbFerien.IsChecked Or cbFeiertage.IsChecked

        If Startup Then Exit Sub

        ' Dropping the first two characters turns "cbFerien" into "Ferien", the same key read
        ' during initialization.
        Name = Mid(sender.name, 3)

        SaveSetting("DranoNia", "OlFeiertage", Name, IIf(sender.IsChecked, "1", "0"))

    End Sub
    ''' <summary>
    ''' Turning on public-folder copying needs a public-folders store among the RDO stores and a
    ''' non-free version. Otherwise the box is unchecked again; that fires Unchecked, re-enters this
    ''' handler and saves "0".
    ''' </summary>
    Private Sub cbFerienToPFs_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles cbFerienToPFs.Checked, cbFeiertageToPFs.Checked, cbFerienToPFs.Unchecked, cbFeiertageToPFs.Unchecked

        Dim Name As String
        Dim found As Boolean = False
        Dim objStore As RDOStore

        Try
            If Startup Then Exit Sub

            If sender.IsChecked Then
                For Each objStore In gobjRDO.Stores
                    If objStore.StoreKind = TxStoreKind.skPublicFolders Then
                        found = True
                        Exit For
                    End If
                Next
                If Not found Then
                    MsgBoxError("Keine öffentlichen Ordner auf diesem System verfügbar...", "", "", False)
                    sender.IsChecked = False
                    Exit Sub
                End If
                If GratisVers Then
                    InfoProVersion("", False, "")
                    sender.IsChecked = False
                    Exit Sub
                End If
            End If

            Name = Mid(sender.name, 3)

            If Not Startup Then SaveSetting("DranoNia", "OlFeiertage", Name, IIf(sender.IsChecked, "1", "0"))
        Catch exc As Exception
            ' Errors are logged and shown, not rethrown, so the checkbox keeps whatever state it
            ' had reached.
            WriteLOG("! cbFerienToPFs_Checked: " & exc.Message, False, 0)
            MsgBoxError(exc.Message, "", "", False)
        End Try

    End Sub
    Private Sub cbHLDsRLDsPrivate_CheckedChanged(sender As Object, e As System.Windows.RoutedEventArgs) Handles cbHLDsPrivate.Checked, cbRLDsPrivate.Checked, cbHLDsPrivate.Unchecked, cbRLDsPrivate.Unchecked

        Dim Name As String

        ' "cbHLDsPrivate" becomes "HLDsPrivate", matching the key restored during initialization.
        Name = Mid(sender.name, 3)

        If Not Startup Then SaveSetting("DranoNia", "OlFeiertage", Name, IIf(sender.IsChecked, "1", "0"))

    End Sub

#End Region

End Class
