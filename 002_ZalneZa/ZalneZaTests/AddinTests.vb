''' <summary>
''' The add-in as the stand-in host loads it: start-up, the ribbon buttons and shutdown, and the
''' branches they rest on (InitRDOs, the duplicate data file warning, the icon list, the mail
''' account lookup).
''' </summary>
Public Class AddinTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own Outlook
    ''' application. Tests that add stores or change Version on it before calling Starten change
    ''' what start-up sees.
    ''' </summary>
    Private ReadOnly app As New Microsoft.Office.Interop.Outlook.Application

    Public Sub New()
        ' Each test starts with German culture and with no saved settings, log or FF.dat, because
        ' Aufraeumen removes them.
        Aufraeumen()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ResetRDOs clears the module-level RDO state that start-up leaves behind, such as
        ' gobjRDO. Without it, the next test's Starten would find a session already set.
        ResetRDOs()
        Aufraeumen()
    End Sub

    Private Function Starten() As AddinModule
        ' Every test that needs the add-in starts it through here with this class's app. Any
        ' changes made to app beforehand are therefore seen at start-up.
        Return OutlookHost.OutlookHost.StartAddin(app)
    End Function

    <Fact>
    Public Sub StartupAttachesToOutlooksProfileAndWritesTheLog()
        Dim addin As AddinModule = Starten()
        Assert.Same(app.Session.MAPIOBJECT, gobjRDO.MAPIOBJECT)
        Assert.Equal("\\Persönliche Ordner\Kalender", gobjRDO.GetDefaultFolder(rdoDefaultFolders.olFolderCalendar).FolderPath)
        Assert.Equal(txtTitel_0, txtTitel)
        Assert.Contains("Startup: ", LogText())
        Assert.Contains("Using RDO/MAPIObject", LogText())
        Assert.Same(addin.ilIcons_2010, gilIcons)
    End Sub

    <Fact>
    Public Sub InfoShowsProductVersionEditionAndOutlook()
        Dim addin As AddinModule = Starten()
        ' Dialoge gives back one text per modal dialog. With no answers given, each dialog is read
        ' and then closed.
        Dim texte = Dialoge(Sub() addin.rbtnInfo.PerformClick())
        Assert.Single(texte)
        Assert.Contains(txtProgName, texte(0))
        Assert.Contains(txtVers, texte(0))
        Assert.Contains("16", texte(0))
        Assert.Contains(gstrOffBitness, texte(0))
    End Sub

    <Fact>
    Public Sub HelpOpensTheDocumentOrNamesTheMissingOne()
        Dim addin As AddinModule = Starten()
        Assert.True(IO.File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DOCFile)))
        ' The help file lies next to the test binaries, so the click opens it without any modal
        ' message.
        Assert.Empty(Dialoge(Sub() addin.rbtnHelp.PerformClick()))
        DOCFile = "Fehlt.htm"
        ' DOCFile is a module variable, so after this change the next click reports the missing
        ' name instead.
        Dim texte = Dialoge(Sub() addin.rbtnHelp.PerformClick())
        GetTitleText()
        Assert.Single(texte)
        Assert.Contains("Fehlt.htm", texte(0))
    End Sub

    <Fact>
    Public Sub RunAndOptionsCheckTheLicenceThenReportTheMissingWpf()
        Dim addin As AddinModule = Starten()
        For Each btn In {addin.rbtnRunAddIn, addin.rbtnRunAddIn2, addin.rbtnOptions}
            ' The log is deleted before each click, so the check that follows sees only the entry
            ' this button wrote.
            IO.File.Delete(AppDataPath() & LOGFile)
            ' For every button the test expects exactly one modal message, and the log names an
            ' error showing the dialog.
            Assert.Single(Dialoge(Sub() btn.PerformClick()))
            Assert.Contains("! Error displaying Dialog", LogText())
        Next
        ' The free edition holds, and CheckLicenses returns False.
        Assert.True(GratisVers)
        Assert.False(CheckLicenses())
    End Sub

    <Fact>
    Public Sub ShutdownResetsTheSessionAndClosesTheLog()
        Dim addin As AddinModule = Starten()
        addin.RaiseAddinBeginShutdown()
        ' After the shutdown event, the session, its init flag and the Outlook object are all
        ' cleared.
        Assert.Null(gobjRDO)
        Assert.False(RDOsInited)
        Assert.Null(gobjOutlook)
    End Sub

    <Fact>
    Public Sub InitRDOsWithoutOutlookObjectLogsOnAndWithoutInstallRootWarns()
        Starten()
        ResetRDOs()
        gobjOutlook = Nothing
        ' With no Outlook object given, InitRDOs still succeeds by logging on to its own session.
        ' That session's MAPIOBJECT differs from Outlook's.
        Assert.True(InitRDOs(AppDomain.CurrentDomain.BaseDirectory, Nothing))
        Assert.True(RDOsLoggedOn)
        Assert.NotSame(app.Session.MAPIOBJECT, gobjRDO.MAPIOBJECT)
        ResetRDOs()

        Dim strKey As String = "SOFTWARE\Microsoft\Office\16.0\Outlook"
        ' The False argument makes DeleteSubKeyTree skip a missing key instead of throwing.
        ' Without this key, InitRDOs returns False, clears gobjRDO and shows one message.
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(strKey, False)
        Dim blnRet As Boolean = True
        Dim texte = Dialoge(Sub() blnRet = InitRDOs(AppDomain.CurrentDomain.BaseDirectory, Nothing))
        Assert.False(blnRet)
        Assert.False(OutlookInstalled)
        Assert.Null(gobjRDO)
        Assert.Contains("Kein Outlook", texte.Single)
        ' OutlookInstalled is a global flag that Aufraeumen does not reset, so the test sets it
        ' back itself.
        OutlookInstalled = True
    End Sub

    <Fact>
    Public Sub StartupWarnsOnlyForDataFilesOfTheSameName()
        app.Session.Profile.AddStore("Archiv", TxStoreKind.skPst)
        ' One "Archiv" store, next to the profile's own stores, raises no warning.
        Assert.Empty(Dialoge(Sub() Starten()))
        ' The RDO state is reset so that the second Starten runs start-up again. With the second
        ' store of the same name, exactly one warning appears.
        ResetRDOs()
        app.Session.Profile.AddStore("Archiv", TxStoreKind.skPst)
        Dim texte = Dialoge(Sub() Starten())
        Assert.Contains("mehr als eine Datendatei mit dem Namen 'Archiv'", texte.Single)
    End Sub

    <Fact>
    Public Sub MailWithoutAccountGetsTheDefaultAccountsName()
        Dim s As RDOSession = OutlookUtilities.LogOnSession(Nothing, Nothing, False, False)
        s.Accounts.Add(New RDOPOP3Account With {.Name = "Privat", .AccountType = rdoAccountType.atPOP3, .UserName = "ich", .SMTPAddress = "ich@example.org"})
        Dim mail As RDOMail = s.GetDefaultFolder(rdoDefaultFolders.olFolderInbox).Items.Add()
        ' The mail is created with no account set, and GetMailAccount is expected to return the
        ' name of the POP3 account added above.
        Assert.Equal("Privat", GetMailAccount(mail, s))
    End Sub

    <Fact>
    Public Sub IconListFollowsOutlooksVersion()
        ' The version is set before start-up. Version 12 gives the 2007 icon list with 26 images.
        app.Version = "12.0.0.6423"
        Dim addin As AddinModule = Starten()
        Assert.Same(addin.ilIcons_2007, gilIcons)
        Assert.Equal(26, gilIcons.Images.Count)
    End Sub

End Class
