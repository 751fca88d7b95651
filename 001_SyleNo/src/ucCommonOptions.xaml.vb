' Provides a WPF options panel with a language picker built from the application directory's
' two-letter subfolders, a protocol checkbox, an add-in list and log-file actions. The host must
' set txtApp, txtSect, txtCommSect, IsMultiLanguage, AppDataPath and gobjApplication, then call
' InitUC. InitUC reads the VB GetSetting store, fills the controls and finally clears Startup.
' Until Startup is cleared the change handlers do nothing, so filling the controls neither saves
' settings nor raises events. User actions reach the host through the ucCO_ events, and the
' control saves only the DoProto flag itself.
Imports System
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Imaging

Public Class ucCommonOptions
    ''' <summary>
    ''' Entries for the language combo. InitUC appends to this list and binds it as ItemsSource, so
    ''' an entry's position here is the SelectedIndex that InitUC computes.
    ''' </summary>
    Public lstItems As New List(Of stComboItem)
    <Serializable()>
    Public Class stComboItem
        Public Property Key As String
        Public Property ItemText As String
        Public Property ItemIcon As BitmapImage
        Public Property Tag As Object

        Public Sub New()
            ' Each new item gets its own GUID string as Key.
            Me.Key = Guid.NewGuid().ToString
        End Sub
    End Class

#Region "'Events'"
    Public Event ucCO_LanguageChanged(CurrLang As Integer, strLangCode As String)
    Public Event ucCO_ProtoSettingsChanged()
    Public Event ucCO_AddInList(strMsg As String)
    Public Event ucCO_LOGAction(strAction As String)
    Public Event ucCO_ShowLog(strFName As String)
#End Region

#Region "'Properties'"
    ''' <summary>
    ''' Stays True until InitUC finishes. The selection and checkbox handlers exit while it is set.
    ''' </summary>
    Private Startup As Boolean = True
    Public MyForm As Object
    Public txtApp As String = ""
    Public txtSect As String = ""
    Public txtCommSect As String = ""
    Public txtTitel As String = ""
    Public IsMultiLanguage As Boolean = False
    Public AppDataPath As String = ""
    Public gobjApplication As Object
    Private CurrLang As Integer = 0
    Private LangCode As String = ""
    ''' <summary>
    ''' Base pack URI for images embedded in the SyleNo assembly. GetBitmapImageFromRes appends a
    ''' file name to it.
    ''' </summary>
    Private gstrPackBase As String = "pack://application:,,,/SyleNo;component/Images/"
    Private m_HideLanguageSettings As Boolean
    Public Property HideLanguageSettings() As Boolean
        Get
            Return m_HideLanguageSettings
        End Get
        Set(ByVal value As Boolean)
            m_HideLanguageSettings = value
            ' The setter changes grpLanguage directly, so it works only once the XAML controls
            ' exist.
            If value Then
                grpLanguage.Visibility = System.Windows.Visibility.Collapsed
            Else
                grpLanguage.Visibility = System.Windows.Visibility.Visible
            End If
        End Set
    End Property
    Private m_ArrangeVertically As Boolean
    Public Property ArrangeVertically() As Boolean
        Get
            Return m_ArrangeVertically
        End Get
        Set(ByVal value As Boolean)
            m_ArrangeVertically = value
            If value Then
                spGroups.Orientation = System.Windows.Controls.Orientation.Vertical
            Else
                spGroups.Orientation = System.Windows.Controls.Orientation.Horizontal
            End If
        End Set
    End Property
#End Region


    Public Function GetBitmapImageFromRes(pngName As String) As BitmapImage
        Dim img As BitmapImage

        Try
            img = New BitmapImage(New Uri(gstrPackBase & pngName, UriKind.Absolute))
            Return img
        Catch ex As Exception
            Debug.Print("! " & Me.Name & "/GetImageFromRes: " & ex.Message)
            Return Nothing
        End Try
    End Function
    Sub InitUC()
        Dim strVal As String
        Dim iIdx As Integer = 0
        Dim iCtr As Integer = 0
        Dim strTempPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim dir As New DirectoryInfo(strTempPath)
        Dim strTempImg As String = ""
        Dim objItem As stComboItem = Nothing

        Try
            CurrLang = CInt(GetSetting(txtApp, txtSect, "CurrLang", "0"))
            LangCode = GetSetting(txtApp, txtSect, "LangCode", "de-DE")
            clLanguage.ItemsSource = Nothing
            iIdx = -1 : iCtr = 0

            ' Only two-letter folder names become entries. iCtr counts only those folders, so it
            ' matches each entry's index in lstItems.
            For Each dir In dir.GetDirectories
                If dir.Name.Length = 2 Then
                    Dim objCultureInfo As CultureInfo = CultureInfo.GetCultureInfo(dir.Name)
                    objItem = New stComboItem
                    With objItem
                        .ItemText = StrConv(objCultureInfo.NativeName, VbStrConv.ProperCase)
                        strTempImg = dir.Name & "_16.png"
                        .ItemIcon = GetBitmapImageFromRes(strTempImg)
                        .Tag = objCultureInfo.TextInfo.CultureName
                    End With
                    lstItems.Add(objItem)
                    ' With LangCode "en-US" and folders "de" then "en", "de" does not match and
                    ' "en" sets iIdx to 1. If several folders match, the last one wins. If none
                    ' matches, iIdx falls back to 0.
                    If LangCode.StartsWith(dir.Name) Then iIdx = iCtr
                    iCtr = iCtr + 1
                End If
            Next

            If iIdx = -1 Then iIdx = 0
            ' Fallback when no language folders exist. It saves LangCode as it was read, which is
            ' "de-DE" when unset, and disables the combo.
            If lstItems.Count = 0 Then
                objItem = New stComboItem
                With objItem
                    .ItemText = "Deutsch"
                    strTempImg = "de_16.png"
                    .ItemIcon = GetBitmapImageFromRes(strTempImg)
                    .Tag = "de-DE"
                End With
                lstItems.Add(objItem)
                SaveSetting(txtApp, txtSect, "LangCode", LangCode)
                clLanguage.IsEnabled = False
            End If
            clLanguage.ItemsSource = lstItems
            clLanguage.SelectedIndex = iIdx

            ' Check whether common value for currLang exists under CommSect
            strVal = GetSetting(txtApp, txtCommSect, "CurrLang")
            If strVal = "" Then
                ' Value not found, get it from App/Section
                strVal = GetSetting(txtApp, txtSect, "CurrLang", "0")
            End If
            ' Replaces the section value read at the start, so a common value under txtCommSect
            ' takes priority. A non-numeric value throws into the Catch.
            CurrLang = CInt(strVal)

            ' The fallback German entry keeps the combo disabled.
            lblLanguageTXT.IsEnabled = IsMultiLanguage : clLanguage.IsEnabled = IsMultiLanguage And clLanguage.IsEnabled

            ' The flag is stored as "1" or "0", and any other value reads as unchecked. Setting
            ' IsChecked raises Checked, but Startup stops a save.
            strVal = GetSetting(txtApp, txtSect, "DoProto", "0")
            cbDoProto.IsChecked = (strVal = "1")

            ' AppDataPath is joined without a separator, so it must already end with one. The
            ' tooltip also serves as the file path that the ShowLog event passes on.
            lblErrorLOG.ToolTip = AppDataPath & lblErrorLOG.Text

            Dim strMailerLOG As String = AppDataPath & "MailerLOG.txt"
            If File.Exists(strMailerLOG) Then
                lblMailerLOG.ToolTip = strMailerLOG
                lblMailerLOG.Visibility = System.Windows.Visibility.Visible
            Else
                ' Hidden keeps the label's layout space, unlike Collapsed.
                lblMailerLOG.Visibility = System.Windows.Visibility.Hidden
            End If
        Catch ex As Exception
            Debug.Print("! " & Me.Name & "/" & "ucCommonOptions_Initialized:" & ex.Message)
        Finally
            ' Startup turns False even after an exception above, such as a subfolder name that
            ' CultureInfo rejects or a non-numeric CurrLang, so the handlers still save changes.
            Startup = False
        End Try
    End Sub
    Private Sub SwitchLanguage()

    End Sub
    Private Sub clLanguage_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles clLanguage.SelectionChanged
        If Startup Or Not IsMultiLanguage Then Exit Sub
        Dim strCurrent As String = clLanguage.SelectedItem.Tag
        ' Any tag starting with "de" maps to 0 and everything else to 1, so "en-US" gives 1.
        ' Nothing is saved here, so the host must save the choice.
        Dim iLang = CInt(IIf(strCurrent.ToLower.StartsWith("de"), 0, 1))

        RaiseEvent ucCO_LanguageChanged(iLang, strCurrent)
    End Sub
    Private Sub cbDoProto_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles cbDoProto.Checked, cbDoProto.Unchecked
        If Startup Then Exit Sub
        ' The setting is saved before the event is raised, so listeners that read DoProto see the
        ' new value.
        SaveSetting(txtApp, txtSect, "DoProto", CStr(IIf(cbDoProto.IsChecked.Value, "1", "0")))
        RaiseEvent ucCO_ProtoSettingsChanged()
    End Sub

    Private Sub btnAddIns_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnAddIns.Click
        Dim AddInListStr As String = ""

        On Error Resume Next

        ' Calls are late-bound on an Object. Excel additionally lists its XLA/XLL add-ins before
        ' the COM add-ins.
        If gobjApplication.Name = "Excel" Then
            AddInListStr = "Excel XLA/XLL-Add-Ins:" + vbNewLine + vbNewLine
            For Each xladdin In gobjApplication.AddIns
                AddInListStr = AddInListStr + xladdin.Name + vbNewLine
            Next
            AddInListStr = AddInListStr & vbNewLine & vbNewLine
        End If
        AddInListStr = AddInListStr + gobjApplication.Name + " COM Add-Ins:" + vbNewLine + vbNewLine
        For Each comaddin In gobjApplication.COMAddIns
            ' Each line reads like "Description (On)", depending on the add-in's Connect state.
            AddInListStr = AddInListStr + comaddin.Description + " (" + IIf(comaddin.Connect, "On", "Off") + ")" + vbNewLine
        Next

        ' Any error above means the host application could not be asked: warn instead of
        ' passing on a partial list.
        If Err.Number <> 0 Then
            Beep()
            MsgBox(gobjApplication.Name & IIf(CurrLang = 0, " nicht gefunden...", " not running..."), MsgBoxStyle.Exclamation, txtTitel)
            Exit Sub
        End If

        RaiseEvent ucCO_AddInList(AddInListStr)
    End Sub
    Private Sub btnLOGOperations_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnLOGExplorer.Click, btnLOGNotepad.Click, btnLOGClipBoard.Click, btnLOGDelete.Click
        ' The sender's control name, such as "btnLOGDelete", tells the host which of the four
        ' buttons was pressed, so the host must match these exact names.
        Dim strName As String = sender.Name
        RaiseEvent ucCO_LOGAction(strName)
    End Sub
    Private Sub lblShowLOGs_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles lblErrorLOG.MouseUp, lblMailerLOG.MouseUp
        ' InitUC set each label's tooltip to the full log file path, so the host receives a path
        ' and not display text.
        RaiseEvent ucCO_ShowLog(sender.Tooltip)
    End Sub
End Class
