''' <summary>
''' Entering the holidays (the dialog's OK) from the settings the dialog saves, read back from the
''' stand-in's calendars; and the options page's log actions.
''' </summary>
Public Class EintragenTests
    Implements IDisposable

    Private ReadOnly app As New Microsoft.Office.Interop.Outlook.Application
    Private ReadOnly Kalender As RDOFolder2

    Public Sub New()
        Aufraeumen()
        ' Every test starts the add-in, works on the default calendar and has 2019 saved as both
        ' the from and to year.
        OutlookHost.OutlookHost.StartAddin(app)
        Kalender = gobjRDO.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar)
        For Each s In {"JahrVon", "JahrBis"}
            SaveSetting("DranoNia", "OlFeiertage", s, "2019")
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ResetRDOs()
        Aufraeumen()
    End Sub

    Private Shared Sub Setzen(ParamArray paare() As String)
        ' The arguments are key and value pairs, so an even count is needed.
        For i As Integer = 0 To UBound(paare) Step 2
            SaveSetting("DranoNia", "OlFeiertage", paare(i), paare(i + 1))
        Next
    End Sub

    Private Shared Function Termine(fld As RDOFolder2) As List(Of RDOAppointmentItem)
        ' The Cast expects only appointments in the folder.
        Return fld.Items.Cast(Of RDOAppointmentItem).ToList
    End Function

    <Fact>
    Public Sub FreeEditionFillsTheFirstCalendarWithTheStatesHolidaysCategoriesAndPrivate()
        Dim schule As RDOFolder2 = Kalender.Folders.Add("Schule")
        ' Besides a subfolder, an Exchange mailbox calendar and a public folder for appointments
        ' are added. The free edition must leave both of those untouched.
        Dim postfach As RDOFolder2 = app.Session.Profile.AddStore("Postfach", TxStoreKind.skPrimaryExchangeMailbox).IPMRootFolder.Folders("Kalender")
        Dim pf As RDOFolder2 = app.Session.Profile.AddStore("Öffentliche Ordner", TxStoreKind.skPublicFolders).IPMRootFolder.Folders.Add("Ferien")
        pf.DefaultItemType = rdoItemType.olAppointmentItem
        ' The category list carries stray spaces, and one holiday calendar path does not exist.
        Setzen("CountryFerien", "DE", "DEFerien/BLKT", "Bayern", "lstFerienKals", postfach.FolderPath & ";" & Kalender.FolderPath & ";" & schule.FolderPath,
               "lstFerienKats", " Grüne Kategorie; Schule", "HLDsPrivate", "1", "FerienToPFs", "1",
               "CountryFeiertage", "DE", "DEFeiertage/BLKT", "Sachsen", "DE/InclFTs", "Neujahr;Buß- und Bettag",
               "lstFeiertageKals", "\\Persönliche Ordner\Gibtsnicht;" & schule.FolderPath)
        Dim intAnzahl As Integer
        ' The return value is the number of appointments entered.
        Dim texte = Dialoge(Sub() intAnzahl = FerienFeiertageEintragen(2019, 2019))

        ' Bayern 2019: Winter, Ostern, Pfingsten, Sommer, Herbst (+ Buß- und Bettag), Weihnachten 2019/20;
        ' neither Exchange, public folders nor a second calendar in the free edition
        Assert.Equal(7, Termine(Kalender).Count)
        Assert.Equal(2, Termine(schule).Count)
        Assert.Empty(Termine(postfach))
        Assert.Empty(Termine(pf))
        Assert.Equal(9, intAnzahl)
        ' Three messages come in order: the missing calendar, the free edition's limits, and the
        ' total.
        Assert.Contains("Gibtsnicht", texte(0))
        Assert.Contains("Exchange Server", texte(1))
        Assert.Contains("nur ein Kalenderordner", texte(1))
        Assert.Contains("9 Termine", texte(2))

        Dim sommer = Termine(Kalender).Single(Function(t) t.Subject = "Sommerferien")
        Assert.Equal(New Date(2019, 7, 29), sommer.Start)
        ' The end is 10 September, one day after the last holiday, 9 September, because the event
        ' is all-day.
        Assert.Equal(New Date(2019, 9, 10), sommer.End)
        Assert.True(sommer.AllDayEvent)
        ' With HLDsPrivate set to 1, school holidays get sensitivity 2. Categories are trimmed and
        ' created, here in green.
        Assert.Equal(2, CInt(sommer.Sensitivity))
        Assert.Equal("Grüne Kategorie;Schule", sommer.Categories)
        Assert.Equal(Redemption.rdoCategoryColor.olCategoryColorGreen, gobjRDO.Categories("Grüne Kategorie").Color)
        Assert.Equal(New Date(2019, 12, 23), Termine(Kalender).Single(Function(t) t.Subject = "Weihnachtsferien").Start)

        Dim feiertage = Termine(schule)
        Assert.Equal({New Date(2019, 1, 1), New Date(2019, 11, 20)}, feiertage.Select(Function(t) t.Start).OrderBy(Function(d) d))
        ' Public holidays take neither the private flag nor the categories.
        Assert.All(feiertage, Sub(t) Assert.Equal(0, CInt(t.Sensitivity)))
        Assert.All(feiertage, Sub(t) Assert.True(String.IsNullOrEmpty(t.Categories)))
    End Sub

    <Fact>
    Public Sub WithoutSavedCalendarTheGivenYearsGoIntoTheDefaultCalendar()
        ' Ferien "0" turns school holidays off. With no saved calendars, everything goes into the
        ' default calendar.
        Setzen("Ferien", "0", "CountryFeiertage", "AT", "ATFeiertage/BLKT", "Wien")
        ' The years passed in win over the saved 2019–2019.
        Dim texte = Dialoge(Sub() FerienFeiertageEintragen(2019, 2020))
        ' Wien: the 13 holidays of all states and Hl. Leopold, in 2019 and 2020 (saved: 2019 only)
        Assert.Equal(28, Termine(Kalender).Count)
        Assert.Contains("28 Termine", texte.Single)
        Dim namen = Termine(Kalender).Select(Function(t) t.Subject).ToList
        Assert.Contains("Hl. Leopold", namen)
        Assert.DoesNotContain("Hl. Florian", namen)
        Assert.DoesNotContain("Sommerferien", namen)
    End Sub

    <Fact>
    Public Sub OptionsLogActionsCopyAndDeleteTheLog()
        WriteLOG("! Testeintrag", False, 0)
        CopyLOG()
        Assert.Contains("! Testeintrag", Clipboard.GetText())
        ' NotepadLOG is only called here; its result is not checked.
        NotepadLOG()
        ' DeleteLOG(False) removes the log file.
        DeleteLOG(False)
        Assert.False(IO.File.Exists(AppDataPath() & LOGFile))
    End Sub

End Class
