' Lets the user maintain one of two lists of calendar folders, each stored as a
' semicolon-separated string of folder paths in the OlFeiertage registry section. Mode picks the
' list: "HLD" uses lstFerienKals and any other value uses lstFeiertageKals. Setting Mode relabels
' the controls and reloads the list view from the registry. The add and delete handlers change
' lstCalendars, refresh the view bound to it and write the whole list back. The apply handler
' copies the other mode's list over this one and reloads.
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Media.Imaging

Public Class ucSelectCalendars
    Private lstCalendars As New List(Of CalItem)
    ''' <summary>
    ''' Image file names are appended to this base to form absolute pack URIs for the application's
    ''' resources.
    ''' </summary>
    Private gstrPackBase As String = "pack://application:,,,/ZalneZa;component/WPFFiles/Images/"
    Private m_Mode As String = ""

    Public Property Mode As String
        Get
            Return m_Mode
        End Get
        Set(value As String)
            ' Assigning Mode is what loads the control, so Mode must be set before the list shows
            ' anything.
            m_Mode = value
            InitControls()
        End Set
    End Property

    ''' <summary>
    ''' FolderPathOrIDs and ToolTipText both receive the full folder path, and the handlers read
    ''' ToolTipText when they save the list or find the selected folder.
    ''' </summary>
    <Serializable()>
    Private Class CalItem
        Public Property Key As String
        Public Property FolderPathOrIDs As String
        Public Property FolderImage As BitmapImage
        Public Property FolderText As String
        Public Property ToolTipText As String
        Public Sub New()
            ' Each new item gets its own GUID string as its key, so two entries with the same path
            ' still differ.
            Key = Guid.NewGuid.ToString()
        End Sub
    End Class

    Public Sub InitControls()
        Try
            ' Only "HLD" and "RLD" change the label and tooltip, but FillCalLists runs for any
            ' value.
            Select Case Mode
                Case "HLD"
                    lblCalsSelected.Content = String.Format(My.Resources.ucFFAssRes.lblCalsSelected, My.Resources.ucFFAssRes.txtHolidays)
                    ' The apply button copies from the other list, so its tooltip names that list.
                    btnApplyCals.ToolTip = String.Format(My.Resources.ucFFAssRes.btnApplyCalsOrCatsTT, My.Resources.ucFFAssRes.txtRedLetterDays)
                Case "RLD"
                    lblCalsSelected.Content = String.Format(My.Resources.ucFFAssRes.lblCalsSelected, My.Resources.ucFFAssRes.txtRedLetterDays)
                    btnApplyCals.ToolTip = String.Format(My.Resources.ucFFAssRes.btnApplyCalsOrCatsTT, My.Resources.ucFFAssRes.txtHolidays)
            End Select
            FillCalLists()
        Catch ex As Exception
            WriteLOG("! " & Name & "/InitControls: " & ex.Message, False, 0)
        End Try
    End Sub
    ''' <summary>
    ''' If the URI or image cannot be created, the error is logged and Nothing is returned, so the
    ''' caller gets an item without an icon instead of an exception.
    ''' </summary>
    Public Function GetBitmapImageFromRes(pngName As String) As BitmapImage
        Try
            Return New BitmapImage(New Uri(gstrPackBase & pngName, UriKind.Absolute))
        Catch ex As Exception
            WriteLOG("! " & Name & "/GetImageFromRes: " & ex.Message, False, 0)
            Return Nothing
        End Try
    End Function
    Public Sub FillCalLists()
        Dim strReg As String = ""
        Dim strKals As String = ""

        Try
            ' The view is unbound before the list is cleared and is bound again after refilling,
            ' so it shows the new contents.
            lvCalsSelected.ItemsSource = Nothing
            lstCalendars.Clear()

            strReg = IIf(Mode = "HLD", "lstFerienKals", "lstFeiertageKals")
            strKals = GetSetting("DranoNia", "OlFeiertage", strReg)
            ' A missing or empty setting becomes the path of the default calendar, so the view
            ' then starts with that one entry.
            If strKals = "" Then
                strKals = gobjRDO.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderCalendar).FolderPath
            End If
            Dim arrKals As Object
            ' For example, "A\Kal;B\Kal" yields two items, and a value without ";" yields one.
            arrKals = Split(strKals, ";")

            For Each strFolder As String In arrKals
                Dim objCal As New CalItem
                With objCal
                    .FolderPathOrIDs = strFolder
                    .FolderImage = GetBitmapImageFromRes("CalFolderIcon_16.png")
                    ' The visible text is the last part of the path, as LastPathName returns it,
                    ' while the tooltip keeps the full path.
                    .FolderText = LastPathName(strFolder, "")
                    .ToolTipText = strFolder
                End With
                lstCalendars.Add(objCal)
            Next

            With lvCalsSelected
                .ItemsSource = lstCalendars
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End With
        Catch ex As Exception
            WriteLOG("! " & Name & "/FillCalLists: " & ex.Message, False, 0)
        End Try
    End Sub

    Private Sub btnAddCal_Click(sender As Object, e As RoutedEventArgs) Handles btnAddCal.Click
        Dim strFolder As String = ""
        Dim strFolderID As String = ""
        Dim strTitel As String = ""
        ' The Outlook folder picker is used when the setting is "1" or when Ctrl is held during
        ' the click.
        Dim blnUseO2003Picker As Boolean = (GetSetting("DranoNia", "OlFeiertage", "UseOutlPickFolder", "0") = "1")
        Dim blnErr As Boolean = False
        Dim oSelFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim objRDOFolder As Redemption.RDOFolder = Nothing
        Dim strReg As String = ""

        Try
            strReg = IIf(Mode = "HLD", "lstFerienKals", "lstFeiertageKals")
            Try
                If blnUseO2003Picker = True Or My.Computer.Keyboard.CtrlKeyDown Then
                    oSelFolder = gobjOutlook.GetNamespace("MAPI").PickFolder
                    ' If the Outlook picker is cancelled, objRDOFolder stays Nothing and the
                    ' handler exits without changes.
                    If Not oSelFolder Is Nothing Then
                        objRDOFolder = gobjRDO.GetRDOObjectFromOutlookObject(oSelFolder)
                    End If
                Else
                    ' The Redemption picker opens at the selected entry's folder, or else at the
                    ' default calendar, hides its New button and is limited to appointment
                    ' folders.
                    If lvCalsSelected.SelectedItems.Count > 0 Then
                        strFolderID = lvCalsSelected.SelectedItem.ToolTipText
                        objRDOFolder = gobjRDO.GetFolderFromPath(strFolderID)
                    Else
                        objRDOFolder = gobjRDO.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderCalendar)
                    End If
                    strTitel = "Kalender für " & IIf(Mode = "HLD", "Ferien", "Feiertage") & " wählen:"
                    objRDOFolder = gobjRDO.PickFolder(objRDOFolder, strTitel, Nothing, Redemption.rdoPickFolderFlags.pffHideNewButton, Redemption.rdoItemType.olAppointmentItem)
                End If
            Catch ex As Exception
                ' Any failure in either picker only sets this flag, and the handler then exits
                ' quietly.
                blnErr = True
            End Try

            DoEvents()

            If blnErr = True Or objRDOFolder Is Nothing Then
                GoTo ExitHandler
            End If


            ' With GratisVers, folders in Exchange mailboxes or public folders are refused, and so
            ' is any addition once one entry exists.
            If GratisVers Then
                If objRDOFolder.Store.StoreKind = Redemption.TxStoreKind.skPrimaryExchangeMailbox Or
                    objRDOFolder.Store.StoreKind = Redemption.TxStoreKind.skDelegateExchangeMailbox Or
                    objRDOFolder.Store.StoreKind = Redemption.TxStoreKind.skPublicFolders Then
                    InfoProVersion("Zugriff auf Exchange Server wird von dieser Version nicht unterstützt...", False, "")
                    GoTo ExitHandler
                End If


                If lvCalsSelected.Items.Count >= 1 Then
                    InfoProVersion("In dieser Version wird nur ein Kalenderordner unterstützt...", False, "")
                    GoTo ExitHandler
                End If
            End If

            Dim objCalNew As New CalItem
            With objCalNew
                ' The stored path comes from GetFolderPath with "\" as separator, but the display
                ' text here is the folder's Name and not LastPathName.
                strFolder = GetFolderPath(objRDOFolder, "\")
                .FolderPathOrIDs = strFolder
                .FolderImage = GetBitmapImageFromRes("CalFolderIcon_16.png")
                .FolderText = objRDOFolder.Name
                .ToolTipText = strFolder
            End With
            lstCalendars.Add(objCalNew)
            With lvCalsSelected
                ' List(Of T) does not notify the bound view of the Add, so the view is refreshed
                ' by hand, and then the new last entry is selected.
                .Items.Refresh()
                .SelectedIndex = .Items.Count - 1
            End With

            strFolder = ""
            ' The whole list is written again: paths A and B give "A;B;", which is trimmed to
            ' "A;B". An empty list stays "" and is not trimmed.
            For intCalendars As Integer = 0 To lstCalendars.Count - 1
                strFolder &= lstCalendars(intCalendars).ToolTipText & ";"
            Next
            If strFolder <> "" Then strFolder = Left(strFolder, Len(strFolder) - 1)
            SaveSetting("DranoNia", "OlFeiertage", strReg, strFolder)

ExitHandler:
            DoEvents()
        Catch ex As Exception
            WriteLOG("! " & Name & "/btnAddCal_Click: " & ex.Message, False, 0)
        End Try
    End Sub

    Private Sub btnDelCal_Click(sender As Object, e As RoutedEventArgs) Handles btnDelCal.Click
        Dim strFolder As String = ""
        Dim intCount As Integer
        Dim strReg As String = ""
        Dim strFolderID As String = ""

        Try
            ' With nothing selected, the handler beeps and returns without asking.
            If lvCalsSelected.SelectedItems.Count = 0 Then
                Beep()
                Exit Sub
            End If
            strReg = IIf(Mode = "HLD", "lstFerienKals", "lstFeiertageKals")
            strFolderID = lvCalsSelected.SelectedItem.ToolTipText
            If Not MsgBoxJN("Eintrag '" & strFolderID & "' wirklich löschen?", eIcons.vbQuestion, "") Then
                Exit Sub
            End If

            ' The view is bound straight to lstCalendars, so its selected index is also the index
            ' in the list.
            lstCalendars.RemoveAt(lvCalsSelected.SelectedIndex)
            With lvCalsSelected
                .Items.Refresh()
                If .Items.Count > 0 Then .SelectedIndex = 0
            End With

            ' Deleting the last entry saves "", and the next FillCalLists turns that into the
            ' default calendar.
            strFolder = ""
            For intCount = 0 To lstCalendars.Count - 1
                strFolder &= lstCalendars(intCount).ToolTipText & ";"
            Next
            If strFolder <> "" Then strFolder = Left(strFolder, Len(strFolder) - 1)
            SaveSetting("DranoNia", "OlFeiertage", strReg, strFolder)

            DoEvents()
        Catch ex As Exception
            WriteLOG("! " & Name & "/btnDelCal_Click: " & ex.Message, False, 0)
        End Try
    End Sub

    Private Sub btnApplyCals_Click(sender As Object, e As RoutedEventArgs) Handles btnApplyCals.Click
        Dim strKals As String
        Dim strInput As String = ""
        Dim strTitle As String = ""

        Try
            strTitle = "Kalendereinstellungen wirklich aus " & IIf(Mode = "HLD", "Feiertagen", "Ferien") & " übernehmen?"
            ' Answering no leaves both settings unchanged.
            If Not MsgBoxJN(strTitle, eIcons.vbQuestion, "") Then
                Exit Sub
            End If

            ' The value is read from the other mode's key and written to this mode's key: in HLD
            ' lstFeiertageKals is copied into lstFerienKals, and in other modes the reverse. An
            ' empty source again loads as the default calendar.
            strInput = IIf(Mode = "HLD", "lstFeiertageKals", "lstFerienKals")
            strKals = GetSetting("DranoNia", "OlFeiertage", strInput)
            strInput = IIf(Mode = "HLD", "lstFerienKals", "lstFeiertageKals")
            SaveSetting("DranoNia", "OlFeiertage", strInput, strKals)
            FillCalLists()
        Catch ex As Exception
            WriteLOG("! " & Name & "/btnApplyCals_Click: " & ex.Message, False, 0)
        End Try
    End Sub

End Class
