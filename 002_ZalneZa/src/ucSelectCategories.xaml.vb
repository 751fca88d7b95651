' Shows every category in dctCategories as a row with a colored icon and a checked state, and
' stores the checked names in a setting whose key depends on Mode. Setting Mode relabels the
' controls through InitControls and rebuilds the list through FillCatList, which reads the saved
' ";"-separated names and checks the matching rows. The check and uncheck handlers call
' UpdateCatSettings, which writes all checked names back under the same key. The edit button
' refills the list after its dialog closes. The apply button copies the value saved under the
' other mode's key into this mode's key, then refills. lstCategories is the shared state:
' FillCatList builds it and UpdateCatSettings reads it.
Imports Redemption
Imports System.Collections.ObjectModel

Public Class ucSelectCategories
    <Serializable()>
    Private Class CatItem
        Public Property Key As String
        Public Property Selected As Boolean
        ''' <summary>
        ''' Filled by GetImageFromImageList from the category's Color, so it is Nothing when that
        ''' conversion fails.
        ''' </summary>
        Public Property CatImage As System.Windows.Media.Imaging.BitmapImage
        ''' <summary>
        ''' Holds the category name with one leading space added, which UpdateCatSettings writes out
        ''' unchanged.
        ''' </summary>
        Public Property CatText As String

        Public Sub New()
            '** ensure unique keys for ListViewItems
            Key = Guid.NewGuid().ToString()
        End Sub
    End Class
    ''' <summary>
    ''' Bound as the ItemsSource of lstCatsSelected and rebuilt from scratch on every FillCatList
    ''' call.
    ''' </summary>
    Private lstCategories As New ObservableCollection(Of CatItem)
    Private gstrPackBase As String = "pack://application:,,,/ZalneZa;component/WPFFiles/Images/"
    Private m_Mode As String = ""
    ''' <summary>
    ''' Assigning Mode at once runs InitControls and so reloads the list. "HLD" selects one pair of
    ''' setting keys, and every other value selects the other pair.
    ''' </summary>
    Public Property Mode As String
        Get
            Return m_Mode
        End Get
        Set(value As String)
            m_Mode = value
            InitControls()
        End Set
    End Property
    ''' <summary>
    ''' Encodes the image as PNG into a memory stream and lets the BitmapImage decode from that
    ''' stream. Any error is logged and Nothing is returned, so the row gets no icon.
    ''' </summary>
    Public Function GetImageFromImageList(imgIndex As Integer, ByRef il As ImageList) As System.Windows.Media.Imaging.BitmapImage
        Try
            '** returns specified image from ImageList
            Dim bmp As System.Drawing.Bitmap
            bmp = il.Images.Item(imgIndex)
            Dim bs As New System.IO.MemoryStream
            Dim bitmapImage As New System.Windows.Media.Imaging.BitmapImage
            bmp.Save(bs, Drawing.Imaging.ImageFormat.Png)
            bmp.Dispose()
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = bs
            bitmapImage.EndInit()
            Return bitmapImage
        Catch ex As Exception
            WriteLOG("! " & Name & "/GetImageFromImageList: " & ex.Message, False, 0)
            Return Nothing
        End Try
    End Function
    Public Sub InitControls()
        Try
            ' Only "HLD" and "RLD" set the label and tooltip; any other value leaves them as they
            ' were but still reloads the list. Each tooltip names the other mode, whose value
            ' btnApplyCats copies.
            Select Case Mode
                Case "HLD"
                    lblCatsSelected.Content = String.Format(My.Resources.ucFFAssRes.lblCatsSelected, My.Resources.ucFFAssRes.CatHoliday)
                    btnApplyCats.ToolTip = String.Format(My.Resources.ucFFAssRes.btnApplyCalsOrCatsTT, My.Resources.ucFFAssRes.txtRedLetterDays)

                Case "RLD"
                    lblCatsSelected.Content = String.Format(My.Resources.ucFFAssRes.lblCatsSelected, My.Resources.ucFFAssRes.CatRedLetterDay)
                    btnApplyCats.ToolTip = String.Format(My.Resources.ucFFAssRes.btnApplyCalsOrCatsTT, My.Resources.ucFFAssRes.txtHolidays)

            End Select
            FillCatList()
        Catch ex As Exception
            WriteLOG("! " & Name & "/InitControls: " & ex.Message, False, 0)
        End Try
    End Sub
    Public Sub FillCatList()
        Dim CatName As String, strCatsRegVal As String
        Dim strKey As String = ""
        Dim blnResult As Boolean
        Dim objNewItem As CatItem = Nothing
        Try
            ' The view is detached before the clear and reattached after the loop, so it is only
            ' bound to the finished list.
            lstCatsSelected.ItemsSource = Nothing
            lstCategories.Clear()
            blnResult = GetCatListFromReg()
            ' If the category list can't be read or is empty, the method returns early, and the
            ' view stays detached and empty.
            If Not blnResult Or cntCatList = 0 Then
                WriteLOG("! FillCatList/Error accessing masterlist...", False, 0)
                Exit Sub
            End If

            ' Mode "HLD" reads lstFerienKats, and every other mode reads lstFeiertageKats. A
            ' category is selected when one of the ";"-separated names, trimmed, equals it, so
            ' "B" is not found in " AB".
            strKey = IIf(Mode = "HLD", "lstFerienKats", "lstFeiertageKats")
            strCatsRegVal = GetSetting("DranoNia", "OlFeiertage", strKey, "")
            For Each CatName In dctCategories.Keys
                objNewItem = New CatItem
                With objNewItem
                    .Selected = Array.Exists(Split(strCatsRegVal, ";"), Function(s) Trim(s) = CatName)
                    ' The category's Color serves as the index into gilIcons.
                    .CatImage = GetImageFromImageList(dctCategories(CatName).Color, gilIcons)
                    .CatText = " " & CatName
                End With
                lstCategories.Add(objNewItem)
            Next

            lstCatsSelected.ItemsSource = lstCategories
            ' Only the first checked row becomes the selection. For rows A, B and C with B and C
            ' checked, SelectedIndex is 1, and SelectionChanged then scrolls that row into view.
            For i = 0 To lstCategories.Count - 1
                objNewItem = lstCategories(i)
                If objNewItem.Selected Then
                    lstCatsSelected.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
            WriteLOG("! " & Name & "/FillCatList: " & ex.Message, False, 0)
        End Try
    End Sub
    Private Sub lstCatsSelected_SelectionChanged(sender As Object, e As Windows.Controls.SelectionChangedEventArgs) Handles lstCatsSelected.SelectionChanged
        lstCatsSelected.ScrollIntoView(lstCatsSelected.SelectedItem)
    End Sub
    Private Sub btnEditCats_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnEditCats.Click
        Try
            ' The dialog is modal, so FillCatList runs only after it closes and then shows any
            ' edited categories.
            With New frmEditCats
                .ShowDialog()
                .Dispose()
            End With
            FillCatList()
        Catch ex As Exception
            WriteLOG("! " & Name & "/btnEditCats_Click: " & ex.Message, False, 0)
        End Try
    End Sub
    Private Sub btnApplyCats_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnApplyCats.Click
        Dim strKey = "", strQuestion = ""
        Dim strValue As String
        Try
            ' Exits without changes unless the user answers yes.
            strQuestion = "Kategorieneinstellungen wirklich aus " & IIf(Mode = "HLD", "Feiertagen", "Ferien") & " übernehmen?"
            If Not MsgBoxJN(strQuestion, eIcons.vbQuestion, "") Then Exit Sub
            ' For Mode "HLD", the value of lstFeiertageKats is read and written over
            ' lstFerienKats. Any other mode copies the opposite way. FillCatList then checks the
            ' copied names.
            strKey = IIf(Mode = "HLD", "lstFeiertageKats", "lstFerienKats")
            strValue = GetSetting("DranoNia", "OlFeiertage", strKey, "")
            strKey = IIf(Mode = "HLD", "lstFerienKats", "lstFeiertageKats")
            SaveSetting("DranoNia", "OlFeiertage", strKey, strValue)
            FillCatList()
        Catch ex As Exception
            WriteLOG("! " & Name & "/btnApplyCats_Click: " & ex.Message, False, 0)
        End Try
    End Sub
    Public Sub UpdateCatSettings()
        Dim strKey As String = ""
        Dim objItem As CatItem = Nothing
        Dim strValue As String
        Try
            ' This is the same key that FillCatList reads for the current Mode, so the next fill
            ' checks exactly what is saved here.
            strKey = IIf(Mode = "HLD", "lstFerienKats", "lstFeiertageKats")
            strValue = ""
            ' The whole value is rebuilt from every row on each call rather than patched, so
            ' unchecking a row just leaves its name out.
            For Each objItem In lstCategories
                If objItem.Selected Then
                    ' CatText keeps its leading space. With " A" and " B" checked, the value
                    ' is " A; B;"; the readers trim each name.
                    strValue = strValue & objItem.CatText & ";"
                End If
            Next
            '** remove trailing semi-colons
            Do While strValue.EndsWith(";")
                strValue = Left(strValue, Len(strValue) - 1)
            Loop
            SaveSetting("DranoNia", "OlFeiertage", strKey, strValue)
        Catch ex As Exception
            WriteLOG("! " & Name & "/UpdateCatSettings: " & ex.Message, False, 0)
        End Try
    End Sub
    Public Sub lstCatsSelected_OnChecked(sender As Object, e As Windows.RoutedEventArgs)
        Try
            ' Both handlers do the same work. UpdateCatSettings runs after DoEvents and reads
            ' Selected from every row.
            DoEvents()
            UpdateCatSettings()
        Catch ex As Exception
            WriteLOG("! " & Name & "/lstCatsSelected_OnChecked: " & ex.Message, False, 0)
        End Try
    End Sub
    Public Sub lstCatsSelected_OnUnchecked(sender As Object, e As Windows.RoutedEventArgs)
        Try
            DoEvents()
            UpdateCatSettings()
        Catch ex As Exception
            WriteLOG("! " & Name & "/lstCatsSelected_OnUnchecked: " & ex.Message, False, 0)
        End Try
    End Sub
End Class
