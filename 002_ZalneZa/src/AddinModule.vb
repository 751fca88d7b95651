#Region "Imports"
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports AddinExpress.MSO
#End Region

''' <summary>
''' Contains the entry points of the Add-in (the default module).
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.Guid("188CF45A-C40C-403F-8BFB-02AAB121CAC6"),   _
 System.Runtime.InteropServices.ProgId("ZalneZa.AddinModule")>   _
Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' Outlook add-in module (the host object is cast to the Outlook application) that builds a
    ''' ribbon tab with a split button whose menu runs the assistant or shows info, help or options.
    ''' AddinInitialize fills shared globals, reads language and logging settings from the registry,
    ''' starts license setup on a background worker and opens the RDO session. AddinStartupComplete
    ''' then uses that session to warn about duplicate data file names and picks the icon set for
    ''' the host version. Ribbon clicks check licenses and open a modal dialog, and
    ''' AddinBeginShutdown releases the sessions and globals.
    ''' </summary>
    Friend WithEvents adxOBVATORibbonTab As AddinExpress.MSO.ADXRibbonTab
    Friend WithEvents adxOBVATORibbonGroupFFA As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents rbtnRunAddIn As AddinExpress.MSO.ADXRibbonSplitButton
    Friend WithEvents AdxRibbonMenu1 As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents rbtnInfo As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbtnHelp As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbtnOptions As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents rbtnRunAddIn2 As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator1 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents ilIcons_2007 As System.Windows.Forms.ImageList
    Friend WithEvents ilIcons_2010 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Created without the component container, unlike the ribbon controls; its DoWork runs the
    ''' license initialization off Outlook's UI thread.
    ''' </summary>
    Friend WithEvents bgwInitLICChecker As System.ComponentModel.BackgroundWorker
    Private components As System.ComponentModel.IContainer

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
        Me.adxOBVATORibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
        Me.adxOBVATORibbonGroupFFA = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
        Me.rbtnRunAddIn = New AddinExpress.MSO.ADXRibbonSplitButton(Me.components)
        Me.AdxRibbonMenu1 = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
        Me.rbtnRunAddIn2 = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.AdxRibbonMenuSeparator1 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
        Me.rbtnInfo = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbtnHelp = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.rbtnOptions = New AddinExpress.MSO.ADXRibbonButton(Me.components)
        Me.ilIcons_2007 = New System.Windows.Forms.ImageList(Me.components)
        Me.ilIcons_2010 = New System.Windows.Forms.ImageList(Me.components)
        Me.bgwInitLICChecker = New System.ComponentModel.BackgroundWorker()
        '
        'adxOBVATORibbonTab
        '
        Me.adxOBVATORibbonTab.Caption = "DranoNia"
        Me.adxOBVATORibbonTab.Controls.Add(Me.adxOBVATORibbonGroupFFA)
        Me.adxOBVATORibbonTab.Id = "DranoNia"
        Me.adxOBVATORibbonTab.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.adxOBVATORibbonTab.[Shared] = True
        '
        'adxOBVATORibbonGroupFFA
        '
        Me.adxOBVATORibbonGroupFFA.Caption = "Ferien/Feiertage"
        Me.adxOBVATORibbonGroupFFA.Controls.Add(Me.rbtnRunAddIn)
        Me.adxOBVATORibbonGroupFFA.Id = "adxOBVATORibbonGroupFFA"
        Me.adxOBVATORibbonGroupFFA.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.adxOBVATORibbonGroupFFA.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.adxOBVATORibbonGroupFFA.[Shared] = True
        '
        'rbtnRunAddIn
        '
        Me.rbtnRunAddIn.Caption = "Ferien && Feiertage eintragen"
        Me.rbtnRunAddIn.Controls.Add(Me.AdxRibbonMenu1)
        Me.rbtnRunAddIn.Glyph = My.Resources.Resources.AddInLogo
        Me.rbtnRunAddIn.Id = "adxRibbonSplitButton_6f5353236a98465083cdf9ce62b19771"
        Me.rbtnRunAddIn.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnRunAddIn.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.rbtnRunAddIn.ScreenTip = "Add-In aufrufen, Info, Hilfe oder Optionen des Add-Ins"
        Me.rbtnRunAddIn.Size = AddinExpress.MSO.ADXRibbonXControlSize.RibbonXControlSizeLarge
        '
        'AdxRibbonMenu1
        '
        Me.AdxRibbonMenu1.Caption = "AdxRibbonMenu1"
        Me.AdxRibbonMenu1.Controls.Add(Me.rbtnRunAddIn2)
        Me.AdxRibbonMenu1.Controls.Add(Me.AdxRibbonMenuSeparator1)
        Me.AdxRibbonMenu1.Controls.Add(Me.rbtnInfo)
        Me.AdxRibbonMenu1.Controls.Add(Me.rbtnHelp)
        Me.AdxRibbonMenu1.Controls.Add(Me.rbtnOptions)
        Me.AdxRibbonMenu1.Id = "adxRibbonMenu_9965692cf6084d72ab2cc3ef8f94bc58"
        Me.AdxRibbonMenu1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.AdxRibbonMenu1.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        '
        'rbtnRunAddIn2
        '
        Me.rbtnRunAddIn2.Caption = "Ferien && Feiertage eintragen"
        Me.rbtnRunAddIn2.Glyph = My.Resources.Resources.AddInLogo
        Me.rbtnRunAddIn2.Id = "adxRibbonButton_0bc861bd4ff546b5b101bb562159ab82"
        Me.rbtnRunAddIn2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnRunAddIn2.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.rbtnRunAddIn2.ScreenTip = "Add-In aufrufen"
        '
        'AdxRibbonMenuSeparator1
        '
        Me.AdxRibbonMenuSeparator1.Id = "adxRibbonMenuSeparator_c630941993104c3b9806c45ec949b423"
        Me.AdxRibbonMenuSeparator1.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        '
        'rbtnInfo
        '
        Me.rbtnInfo.Caption = "Info"
        Me.rbtnInfo.Glyph = My.Resources.Resources.Info
        Me.rbtnInfo.Id = "rbtnInfo"
        Me.rbtnInfo.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnInfo.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.rbtnInfo.ScreenTip = "Infos zum Add-In anzeigen"
        '
        'rbtnHelp
        '
        Me.rbtnHelp.Caption = "Hilfe"
        Me.rbtnHelp.Glyph = My.Resources.Resources.Help
        Me.rbtnHelp.Id = "rbtnHelp"
        Me.rbtnHelp.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnHelp.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.rbtnHelp.ScreenTip = "Hilfe zum Add-In anzeigen"
        '
        'rbtnOptions
        '
        Me.rbtnOptions.Caption = "Optionen"
        Me.rbtnOptions.Glyph = My.Resources.Resources.Options
        Me.rbtnOptions.Id = "rbtnOptions"
        Me.rbtnOptions.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.rbtnOptions.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
        Me.rbtnOptions.ScreenTip = "Einstellungen des Add-Ins ändern"
        '
        'ilIcons_2007
        '
        Me.ilIcons_2007.ImageStream = CType(resources.GetObject("ilIcons_2007.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons_2007.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons_2007.Images.SetKeyName(0, "00 Weiß.ico")
        Me.ilIcons_2007.Images.SetKeyName(1, "01 Rot.ico")
        Me.ilIcons_2007.Images.SetKeyName(2, "02 Orange.ico")
        Me.ilIcons_2007.Images.SetKeyName(3, "03 Pfirsich.ico")
        Me.ilIcons_2007.Images.SetKeyName(4, "04 Gelb.ico")
        Me.ilIcons_2007.Images.SetKeyName(5, "05 Grün.ico")
        Me.ilIcons_2007.Images.SetKeyName(6, "06 Blaugrün.ico")
        Me.ilIcons_2007.Images.SetKeyName(7, "07 Olivgrün.ico")
        Me.ilIcons_2007.Images.SetKeyName(8, "08 Blau.ico")
        Me.ilIcons_2007.Images.SetKeyName(9, "09 Lila.ico")
        Me.ilIcons_2007.Images.SetKeyName(10, "10 Braun.ico")
        Me.ilIcons_2007.Images.SetKeyName(11, "11 Stahlblau.ico")
        Me.ilIcons_2007.Images.SetKeyName(12, "12 Stahlblau dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(13, "13 Grau.ico")
        Me.ilIcons_2007.Images.SetKeyName(14, "14 Grau dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(15, "15 Schwarz.ico")
        Me.ilIcons_2007.Images.SetKeyName(16, "16 Rot dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(17, "17 Orange dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(18, "18 Pfirsich dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(19, "19 Gelb dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(20, "20 Grün dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(21, "21 Blaugrün dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(22, "22 Olivgrün dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(23, "23 Blau dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(24, "24 Lila dunkel.ico")
        Me.ilIcons_2007.Images.SetKeyName(25, "25 Braun dunkel.ico")
        '
        'ilIcons_2010
        '
        Me.ilIcons_2010.ImageStream = CType(resources.GetObject("ilIcons_2010.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons_2010.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons_2010.Images.SetKeyName(0, "Farbe 00.ico")
        Me.ilIcons_2010.Images.SetKeyName(1, "Farbe 01.ico")
        Me.ilIcons_2010.Images.SetKeyName(2, "Farbe 02.ico")
        Me.ilIcons_2010.Images.SetKeyName(3, "Farbe 03.ico")
        Me.ilIcons_2010.Images.SetKeyName(4, "Farbe 04.ico")
        Me.ilIcons_2010.Images.SetKeyName(5, "Farbe 05.ico")
        Me.ilIcons_2010.Images.SetKeyName(6, "Farbe 06.ico")
        Me.ilIcons_2010.Images.SetKeyName(7, "Farbe 07.ico")
        Me.ilIcons_2010.Images.SetKeyName(8, "Farbe 08.ico")
        Me.ilIcons_2010.Images.SetKeyName(9, "Farbe 09.ico")
        Me.ilIcons_2010.Images.SetKeyName(10, "Farbe 10.ico")
        Me.ilIcons_2010.Images.SetKeyName(11, "Farbe 11.ico")
        Me.ilIcons_2010.Images.SetKeyName(12, "Farbe 12.ico")
        Me.ilIcons_2010.Images.SetKeyName(13, "Farbe 13.ico")
        Me.ilIcons_2010.Images.SetKeyName(14, "Farbe 14.ico")
        Me.ilIcons_2010.Images.SetKeyName(15, "Farbe 15.ico")
        Me.ilIcons_2010.Images.SetKeyName(16, "Farbe 16.ico")
        Me.ilIcons_2010.Images.SetKeyName(17, "Farbe 17.ico")
        Me.ilIcons_2010.Images.SetKeyName(18, "Farbe 18.ico")
        Me.ilIcons_2010.Images.SetKeyName(19, "Farbe 19.ico")
        Me.ilIcons_2010.Images.SetKeyName(20, "Farbe 20.ico")
        Me.ilIcons_2010.Images.SetKeyName(21, "Farbe 21.ico")
        Me.ilIcons_2010.Images.SetKeyName(22, "Farbe 22.ico")
        Me.ilIcons_2010.Images.SetKeyName(23, "Farbe 23.ico")
        Me.ilIcons_2010.Images.SetKeyName(24, "Farbe 24.ico")
        Me.ilIcons_2010.Images.SetKeyName(25, "Farbe 25.ico")
        '
        'bgwInitLICChecker
        '
        '
        'AddinModule
        '
        Me.AddinName = "DranoNia Publishing · Ferien & Feiertags-Assistent"
        Me.[Namespace] = "DranoNiaAddIns"
        Me.SupportedApps = CType(4, AddinExpress.MSO.ADXOfficeHostApp)

    End Sub

    ''' <summary>
    ''' This class's static member holding the reference to the current instance.
    ''' If more than one module is defined in this Add-in, define this member in each additionally added module as well.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property CurrentInstance As AddinModule
        Get
            ' DirectCast throws InvalidCastException if the base module's current instance is not
            ' an AddinModule.
            Return DirectCast(ADXAddinModule.CurrentInstance, AddinModule)
        End Get
    End Property

    ''' <summary>
    ''' The reference to the Outlook Application object.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OutlookApp() As Microsoft.Office.Interop.Outlook._Application
        Get
            ' Casts the host to Outlook's application interface; the globals set in
            ' AddinInitialize are filled from here.
            Return DirectCast(Me.HostApplication, Microsoft.Office.Interop.Outlook._Application)
        End Get
    End Property

    Private Sub bgwInitLICChecker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) _
        Handles bgwInitLICChecker.DoWork
        ' Runs on a thread-pool thread started from AddinInitialize, so Outlook's startup does not
        ' wait for license initialization.
        modLicense.InitLICChecker()

    End Sub

    Public Sub New()
        MyBase.New()

        ' The culture is set before InitializeComponent so that resource lookups made while
        ' building the components use the LangCode culture.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)
        My.Application.ChangeUICulture(LangCode)
        My.Application.ChangeCulture(LangCode)
        Application.EnableVisualStyles()

        'This call is required by the Add-in Express Add-in Module Component Designer.
        InitializeComponent()

        Application.EnableVisualStyles()

    End Sub

#Region "Add-in Express automatic code"
    ''' <summary>
    ''' Creates the container lazily, so callers always get a non-null container even before
    ''' InitializeComponent has run.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then
            components = New System.ComponentModel.Container
        End If
        Return components
    End Function

    ''' <summary>
    ''' Called during COM registration of the assembly; Add-in Express writes the add-in's
    ''' registration for the given type.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub AddinRegister(ByVal t As Type)
        ADXAddinModule.ADXRegister(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub AddinUnregister(ByVal t As Type)
        ADXAddinModule.ADXUnregister(t)
    End Sub

    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub
#End Region

    ''' <summary>
    ''' The order matters: globals and settings come first, then the config file and log, and the
    ''' RDO session is started last. Under On Error Resume Next, a failing step is skipped silently
    ''' and the next one still runs.
    ''' </summary>
    Private Sub AddinModule_AddinInitialize(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.AddinInitialize
        'sub is executed only once at Outlook startup
        'put here all initialization code that is needed only once per Outlook session

        On Error Resume Next
        gobjApplication = Me.OutlookApp
        gobjAssy = Assembly.GetExecutingAssembly
        gobjOutlook = Me.OutlookApp
        gstrProgID = Me.GetProgID
        ' Yields the suffix "/32 Bit" or "/64 Bit" from the host process bitness.
        gstrOffBitness = IIf(Me.HostBitness = ADXHostBitness.Bit32, "/32 Bit", "/64 Bit")

        Dim lstrTemp As String = AppDataPath()

        ' Language Infos aus Registry holen
        lstrTemp = GetSetting("DranoNia", "OlFeiertage", "CurrLang", "0")
        ' Val reads only the leading number, so "2" gives 2 and "abc" gives 0; CInt then rounds
        ' any fraction.
        CurrLang = CInt(Val(lstrTemp))

        lstrTemp = GetSetting("DranoNia", "OlFeiertage", "DoProto", "0")
        ' Only the exact text "1" switches logging on; "true" or "yes" leaves it off.
        DoProto = (lstrTemp = "1")

        ' ensure config-file for currently used language is there
        GetTitleText()

        lstrTemp = My.Application.Info.ProductName & " " & _
                        My.Application.Info.Version.ToString & ", " & _
                        Application.ProductName & " " & _
                        Application.ProductVersion
        WriteLOG("Startup: " & lstrTemp, False, 0)

        ' initialize relevent Global Resources
        InitGlobalResources()

        ' run InitLICChecker() as background task
        ' to speed up the subsequent CheckLicenses() 
        bgwInitLICChecker.RunWorkerAsync()

        ' init the RDOSession (ev. start new Process)
        InitRDOs(AppDomain.CurrentDomain.BaseDirectory, Nothing)

    End Sub

    ''' <summary>
    ''' Runs after AddinInitialize, so gobjRDO is expected to have been opened by InitRDOs by this
    ''' point.
    ''' </summary>
    Private Sub AddinModule_AddinStartupComplete(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.AddinStartupComplete
        'sub is executed when startup has been completed - e.g. all command bars have been created

        On Error Resume Next

        Const pstrInfo = "Um den Namen einer Datendatei zu ändern, klicken Sie mit der rechten Maustaste " & _
                         "auf den Namen in der Outlook-Ordneransicht und wählen 'Eigenschaften für " & _
                         "<Datendateiname>' im Kontextmenü an. Im dann folgenden Dialog klicken Sie auf " & _
                         "'Erweitert' und geben im Feld 'Name' den eindeutigen Namen für die Datendatei ein. " & _
                         "Schließen Sie dann alle Dialoge mit einem Klick auf 'OK'..."

        Dim AntwortJN As Integer
        ' Holds the store names seen so far. Contains compares strings with case sensitivity, so
        ' "Archiv" and "archiv" are not reported as duplicates.
        Dim lStores As New ArrayList
        Dim lStore As Redemption.RDOStore

        ' Prüfung auf doppelte DatendateiNamen
        For Each lStore In gobjRDO.Stores
            If lStores.Contains(lStore.Name) Then
                ' Fires once for each repeat: stores named A, B, A, A raise the warning on the
                ' third and on the fourth store. The pstrInfo text is passed as extra detail for
                ' the dialog.
                AntwortJN = MsgBoxEx("Sie verwenden mehr als eine Datendatei mit dem Namen '" & lStore.Name & _
                                     "' - dies kann zu Problemen beim Zugriff auf Ordner führen, die unter " & _
                                     "identischen Namen in mehreren Datendateien vorhanden sind! Es wird " & _
                                     "dringend empfohlen, den Datendateien eindeutige Namen zu geben! " & _
                                     "Klicken Sie auf das Symbol unten links für weitere Informationen...", _
                                      Nothing, eIcons.vbExclamation, 1, 1, False, "", pstrInfo, "", -1, -1, 0, _
                                      Nothing, False, False, False)
                DoEvents()
            End If
            ' Every name is added, duplicates included; this is harmless because a later match
            ' only needs one prior entry.
            lStores.Add(lStore.Name)
        Next

        ' Hosts below major version 14 get the 2007 icons, and 14 or higher get the 2010 set. Both
        ' lists hold 26 images at indexes 0 to 25, so an index picks the matching color in either
        ' set.
        If Me.HostMajorVersion < 14 Then
            gilIcons = ilIcons_2007
        Else
            gilIcons = ilIcons_2010
        End If


    End Sub

    Private Sub AddinModule_AddinBeginShutdown(sender As Object, e As System.EventArgs) _
        Handles Me.AddinBeginShutdown

        ' Resume Next keeps shutdown going if one reset fails, so the global references are still
        ' cleared.
        On Error Resume Next

        ' The RDO and license resources are released before the global Outlook references are set
        ' to Nothing.
        ResetRDOs()
        ResetLICChecker()
        MyRibbon = Nothing  'sicherheitshalber

        ' log file schließen
        WriteLOG("^", False, 0)

        gobjOutlook = Nothing
        gobjApplication = Nothing
        gobjAssy = Nothing

        ' Forces a collection after the references above are dropped, so their objects can be
        ' reclaimed before the host unloads.
        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Renames the prefix in the generated ribbon XML, so that "xmlns:shared" becomes
    ''' "xmlns:OBVATO" and "shared:tab" becomes "OBVATO:tab". This applies to every occurrence, not
    ''' just the tab marked Shared.
    ''' </summary>
    Private Sub AddinModule_OnRibbonBeforeLoad(sender As Object, e As ADXRibbonBeforeLoadEventArgs) _
        Handles Me.OnRibbonBeforeLoad

        On Error Resume Next
        ' Problem in der RibbonX Datei:
        ' compile-Fehler:
        ' Kein Name für Namespace 'shared' in Namespacezuordnung definiert.

        e.Xml = Replace(e.Xml, "shared:", "OBVATO:")
        e.Xml = Replace(e.Xml, ":shared", ":OBVATO")

    End Sub

    ''' <summary>
    ''' Keeps the ribbon UI in the global MyRibbon for use elsewhere; shutdown clears it again.
    ''' </summary>
    Private Sub AddinModule_OnRibbonLoaded(sender As Object, ribbon As IRibbonUI) _
        Handles Me.OnRibbonLoaded

        ' spezial Ribbon UI Steuerung

        MyRibbon = ribbon

    End Sub

    Private Sub rbtnInfo_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) _
        Handles rbtnInfo.OnClick

        ' Call the DB Info Dialog
        ShowInfo("", "")

    End Sub

    Private Sub rbtnHelp_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) _
        Handles rbtnHelp.OnClick

        ' call the Help Dialog
        ShowHelp()

    End Sub

    ''' <summary>
    ''' Handles both the split button's main part and the identical menu entry, so both open the
    ''' dialog on its default first page.
    ''' </summary>
    Private Sub rbtnRunAddIn_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) _
        Handles rbtnRunAddIn.OnClick, rbtnRunAddIn2.OnClick

        ' OnClick event from rbtnRunAddin - zeigt den ersten Tab
        ' or event from rbtnRunAddIn2 from the pop-up-menu

        Try
            ' Halt..., erst nochmal die Lizenznutzung überprüfen !
            '---Prio 1 --- Lizeng für dieses SubAdd-In / evaluation period active?
            ' This function runs only one time - runtime checks will be done every 25 minutes only
            Dim bRet As Boolean = CheckLicenses()

            ' DoEvents on each side of the cursor change lets the message loop repaint before the
            ' dialog is built.
            DoEvents()
            Cursor.Current = Cursors.WaitCursor
            DoEvents()

            ' A new dialog is built for each click; ShowDialog blocks until the user closes it,
            ' and only then does Dispose run.
            Dim vfrmFFAssW As New frmFFAssWPF
            With vfrmFFAssW
                ' InitPage is automatically done by Form_Load Event of Dlg
                .ShowDialog()
                .Dispose()
            End With
            vfrmFFAssW = Nothing

        Catch ex As Exception
            ' Any exception from the license check or the dialog is logged with a "!" prefix and
            ' also shown to the user.
            WriteLOG("! Error displaying Dialog: " & ex.Message, False, 0)
            MsgBox("Error displaying Dialog: " & ex.Message)
        Finally
            ' Runs after success and after failure alike, so the wait cursor never stays on.
            DoEvents()
            Cursor.Current = Cursors.Default
            DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Works like rbtnRunAddIn_OnClick, but calls InitDialog(True) before ShowDialog so the dialog
    ''' opens on its options page.
    ''' </summary>
    Private Sub rbtnOptions_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) _
        Handles rbtnOptions.OnClick
        ' OnClick event from Options

        Const OpenDialogOnOptionsPage = True

        Try
            ' Halt..., erst nochmal die Lizenznutzung überprüfen !
            '---Prio 1 --- Lizenz für dieses SubAdd-In / evaluation period active?
            ' This function runs only one time - runtime checks will be done every 25 minutes only
            Dim bRet As Boolean = CheckLicenses()
            
            DoEvents()
            Cursor.Current = Cursors.WaitCursor
            DoEvents()

            Dim vfrmFFAssW As New frmFFAssWPF
            With vfrmFFAssW
                ' reset to Options page
                .InitDialog(OpenDialogOnOptionsPage)
                .ShowDialog()
                .Dispose()
            End With
            vfrmFFAssW = Nothing

        Catch ex As Exception
            WriteLOG("! Error displaying Dialog: " & ex.Message, False, 0)
            MsgBox("Error displaying Dialog: " & ex.Message)
        Finally
            DoEvents()
            Cursor.Current = Cursors.Default
            DoEvents()
        End Try

    End Sub

End Class
