' Lets the user pick a country and a region for one of two modes, HLD or RLD, each with its own
' shared Curr* globals and its own saved settings. Setting Mode runs InitControls. It labels the
' control, rebuilds the country menu and reloads data for the chosen country. It then rebuilds the
' region menu from the loaded arrFerien entries and restores the saved region with its image. Menu
' clicks store the new choice in the globals and settings and then call InitControls again, so
' every change goes through the same rebuild path. The two buttons briefly point the general
' CurrCountry/CurrBLKT globals at this control's choice while a dialog is shown.
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Public Class ucSelectCountryAndState

    ''' <summary>
    ''' Expected values are HLD or RLD. Any other value leaves the label and buttons untouched in
    ''' InitControls and makes every later branch use the Feiertage globals and keys, because each
    ''' test checks only for HLD or RLD.
    ''' </summary>
    Private m_Mode As String = ""
    Public Property Mode() As String
        Get
            Return m_Mode
        End Get
        Set(ByVal value As String)
            m_Mode = value
            ' Each assignment rebuilds the whole control, so setting Mode to the same value again
            ' still reloads the data and both menus.
            Call InitControls()
        End Set
    End Property

    ''' <summary>
    ''' Loads a bitmap resource by name, saves it as PNG into a memory stream and wraps that stream
    ''' in a WPF BitmapImage. For a name with no resource, GetObject returns Nothing and the Save
    ''' call throws. The error is then logged and Nothing is returned, so callers get an empty image
    ''' source rather than an exception.
    ''' </summary>
    Public Function GetImageFromResources(imgName As String) As BitmapImage
        Dim myBitMap As System.Drawing.Bitmap = Nothing

        Try
            myBitMap = CType(My.Resources.ResourceManager.GetObject(imgName), System.Drawing.Bitmap)
            Dim ms As New System.IO.MemoryStream
            Dim img As New BitmapImage

            myBitMap.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            img.BeginInit()
            img.StreamSource = ms
            img.EndInit()

            Return img
        Catch ex As Exception
            Call WriteLOG("! " & Me.Name & "/GetImageFromResources: " & ex.Message, False, 0)
            Return Nothing
        End Try
    End Function

    Public Sub InitControls()
        Dim strImg As String = ""
        Dim ourImg As BitmapImage = Nothing
        Dim strBLKTName As String = ""
        Dim strDefaultBLKT As String = ""
        Dim strInclFTsKey As String = ""
        Dim strInclFTs As String = ""

        Try
            ' Only the label text and which of the two buttons is visible depend on this switch;
            ' the rest of the method tests Mode again where it needs to.
            Select Case Mode
                Case "HLD"
                    lblCountryAndState.Content = String.Format(My.Resources.ucFFAssRes.lblCountryAndState, My.Resources.ucFFAssRes.txtHolidays)
                    btnEditRLDs.Visibility = Windows.Visibility.Collapsed
                    btnHolidaysInfos.Visibility = Windows.Visibility.Visible
                Case "RLD"
                    lblCountryAndState.Content = String.Format(My.Resources.ucFFAssRes.lblCountryAndState, My.Resources.ucFFAssRes.txtRedLetterDays)
                    btnEditRLDs.Visibility = Windows.Visibility.Visible
                    btnHolidaysInfos.Visibility = Windows.Visibility.Collapsed
            End Select

            ' neu aufbauen'
            Call InitCountryContextMenu()

            ' Land ermitteln und Bild ermitteln'
            Dim workCountry As String = CStr(IIf(Mode = "HLD", CurrCountryFerien, CurrCountryFeiertage))
            ' Codes other than DE, AT and CH leave ourImg as Nothing, so the flag is cleared, and
            ' keep whatever country name the globals held before.
            Select Case workCountry
                Case "DE"
                    ourImg = GetImageFromResources("Germany_16")
                    If Mode = "HLD" Then
                        CurrCountryNameFerien = "Deutschland"
                    Else
                        CurrCountryNameFeiertage = "Deutschland"
                    End If
                Case "AT"
                    ourImg = GetImageFromResources("Austria_16")
                    If Mode = "HLD" Then
                        CurrCountryNameFerien = "Österreich"
                    Else
                        CurrCountryNameFeiertage = "Österreich"
                    End If
                Case "CH"
                    ourImg = GetImageFromResources("Switzerland_16")
                    If Mode = "HLD" Then
                        CurrCountryNameFerien = "Schweiz"
                    Else
                        CurrCountryNameFeiertage = "Schweiz"
                    End If
            End Select
            lblCurrCountry.Content = IIf(Mode = "HLD", CurrCountryNameFerien, CurrCountryNameFeiertage)
            imgCurrCountry.Source = ourImg

            ' Ferien neu laden'
            FerienLaden(workCountry)
            FeiertageLaden(workCountry, CurrYear, False)

            ' Bundesland ermitteln (Ferien'
            Call InitBLKTContextMenu(workCountry)
            ' Relies on the load calls above having run for workCountry, so arrFerien holds that
            ' country's entries. Its first entry's Bundesland becomes the fallback region when no
            ' region was saved.
            strDefaultBLKT = arrFerien(1).Bundesland
            If Mode = "HLD" Then
                ' The key joins country code and mode. For example, DE in HLD mode reads
                ' DEFerien/BLKT, so each country keeps its own saved region per mode, and
                ' switching countries does not lose the other country's choice.
                strBLKTName = CStr(GetSetting("DranoNia", "OlFeiertage", CurrCountryFerien & "Ferien/BLKT", strDefaultBLKT))
                strImg = CurrCountryFerien & "_"
            Else
                strBLKTName = CStr(GetSetting("DranoNia", "OlFeiertage", CurrCountryFeiertage & "Feiertage/BLKT", strDefaultBLKT))
                strImg = CurrCountryFeiertage & "_"
            End If
            lblCurrState.Content = strBLKTName
            ' The region image name is the country code, an underscore and the abbreviation from
            ' BLKTKuerzel. For example, country AT with abbreviation X looks up resource AT_X, the
            ' same name InitBLKTContextMenu uses for the menu icon.
            strImg += BLKTKuerzel(workCountry, strBLKTName)

            ' Bild zu diesem BLKT-Namen ermitteln'
            ourImg = GetImageFromResources(strImg)
            imgCurrState.Source = ourImg

            If Mode = "HLD" Then
                ' The abbreviation is derived from the saved name, then the name is rebuilt from
                ' that abbreviation. The globals therefore hold the form BLKTName returns rather
                ' than the raw setting text.
                CurrBLKTFerien = BLKTKuerzel(workCountry, strBLKTName)
                CurrBLKTNameFerien = BLKTName(workCountry, CurrBLKTFerien)
            Else
                CurrBLKTFeiertage = BLKTKuerzel(workCountry, strBLKTName)
                CurrBLKTNameFeiertage = BLKTName(workCountry, CurrBLKTFeiertage)
            End If

            ' In RLD mode, a missing or empty InclFTs setting for the country (for example the key
            ' AT/InclFTs) is filled from GetInclFTs for the current region and saved. Later runs
            ' read it back instead of recomputing; cmsBLKT_Click deletes this key to force a
            ' recompute.
            If Mode = "RLD" Then
                strInclFTsKey = CurrCountryFeiertage & "/InclFTs"
                strInclFTs = CStr(GetSetting("DranoNia", "OlFeiertage", strInclFTsKey, ""))
                If strInclFTs = "" Then
                    strInclFTs = GetInclFTs(CurrBLKTFeiertage)
                    SaveSetting("DranoNia", "OlFeiertage", strInclFTsKey, strInclFTs)
                End If
            End If


        Catch ex As Exception
            Call WriteLOG("! " & Me.Name & "/InitControls: " & ex.Message, False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and refills the country menu with three fixed items whose Tag carries the country
    ''' code read by cmsCountry_Click. Clearing first keeps repeated InitControls calls from piling
    ''' up duplicate items.
    ''' </summary>
    Public Sub InitCountryContextMenu()
        Dim CountryItem As MenuItem = Nothing
        Dim ourImg As Image = Nothing

        Try
            With cmsCountry
                .Items.Clear()

                CountryItem = New MenuItem
                With CountryItem
                    ourImg = New Image
                    ourImg.Source = GetImageFromResources("Germany_16")
                    .Icon = ourImg
                    .Header = "Deutschland"
                    .Tag = "DE"
                End With
                .Items.Add(CountryItem)
                AddHandler CountryItem.Click, AddressOf cmsCountry_Click

                CountryItem = New MenuItem
                With CountryItem
                    ourImg = New Image
                    ourImg.Source = GetImageFromResources("Austria_16")
                    .Icon = ourImg
                    .Header = "Österreich"
                    .Tag = "AT"
                End With
                .Items.Add(CountryItem)
                AddHandler CountryItem.Click, AddressOf cmsCountry_Click

                CountryItem = New MenuItem
                With CountryItem
                    ourImg = New Image
                    ourImg.Source = GetImageFromResources("Switzerland_16")
                    .Icon = ourImg
                    .Header = "Schweiz"
                    .Tag = "CH"
                End With
                .Items.Add(CountryItem)
                AddHandler CountryItem.Click, AddressOf cmsCountry_Click
            End With

        Catch ex As Exception
            Call WriteLOG("! " & Me.Name & "/InitCountryContextMenu: " & ex.Message, False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the region menu with one item per distinct Bundesland in arrFerien(1 to cntFerien), in
    ''' order of first appearance; entries A, B, A give two items, A then B. The Tag holds the
    ''' abbreviation from BLKTKuerzel, which both the icon resource name and cmsBLKT_Click use. With
    ''' cntFerien zero the menu stays empty.
    ''' </summary>
    Public Sub InitBLKTContextMenu(ForCountry As String)
        Dim strBLKT As String
        Dim blnFound As Boolean = False

        Dim BLKTItem As MenuItem = Nothing
        Dim ourImg As Image = Nothing

        Try
            With cmsBLKT
                .Items.Clear()

                For x As Integer = 1 To cntFerien
                    strBLKT = arrFerien(x).Bundesland
                    blnFound = False
                    For y As Integer = 0 To .Items.Count - 1
                        If .Items(y).Header = strBLKT Then
                            blnFound = True
                            Exit For
                        End If
                    Next
                    If Not blnFound Then
                        BLKTItem = New MenuItem
                        With BLKTItem
                            .Header = strBLKT
                            .Tag = BLKTKuerzel(ForCountry, strBLKT)
                            ourImg = New Image
                            ourImg.Source = GetImageFromResources(CStr(ForCountry & "_" & .Tag))
                            .Icon = ourImg
                        End With
                        .Items.Add(BLKTItem)
                        AddHandler BLKTItem.Click, AddressOf cmsBLKT_Click
                    End If
                Next
            End With

        Catch ex As Exception
            Call WriteLOG("! " & Me.Name & "/InitBLKTContextMenu: " & ex.Message, False, 0)
        End Try
    End Sub

    Private Sub ucSelectCountryAndState_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both buttons share this handler, and the sender decides which dialog opens. It saves the
    ''' four general globals, replaces them with this mode's choice, writes the country to the
    ''' Country setting and reloads data. After the dialog returns it restores all four, writes the
    ''' old country back and reloads again, so the shared data matches the general choice once more.
    ''' </summary>
    Private Sub btnHolidayInfosEditRLDs_Click(sender As Object, e As RoutedEventArgs) Handles btnHolidaysInfos.Click, btnEditRLDs.Click
        Dim myCountry As String = CurrCountry
        Dim myCountryName As String = CurrCountryName
        Dim myBLKT As String = CurrBLKT
        Dim myBLKTName As String = CurrBLKTName

        ' Globale Variable für das auszulesende Land vorübergehend setzen'
        If Mode = "HLD" Then
            CurrCountry = CurrCountryFerien
            CurrCountryName = CurrCountryNameFerien
            CurrBLKT = CurrBLKTFerien
            CurrBLKTName = CurrBLKTNameFerien
        Else
            CurrCountry = CurrCountryFeiertage
            CurrCountryName = CurrCountryNameFeiertage
            CurrBLKT = CurrBLKTFeiertage
            CurrBLKTName = CurrBLKTNameFeiertage
        End If

        ' Ferien für diese Land neu laden'
        SaveSetting("DranoNia", "OlFeiertage", "Country", CurrCountry)
        FerienLaden(CurrCountry)
        FeiertageLaden(CurrCountry, CurrYear, False)

        ' Dialog zeigen'
        If sender Is btnHolidaysInfos Then
            ShowFerienuebersicht()
        Else
            ShowEditFeiertage()
        End If

        ' Globale Variable zurücksetzen'
        CurrCountry = myCountry
        CurrCountryName = myCountryName
        CurrBLKT = myBLKT
        CurrBLKTName = myBLKTName
        SaveSetting("DranoNia", "OlFeiertage", "Country", CurrCountry)
        FerienLaden(CurrCountry)
        FeiertageLaden(CurrCountry, CurrYear, False)
    End Sub

    ''' <summary>
    ''' Opens the button's context menu directly below it on a normal click, so the button acts as a
    ''' drop-down.
    ''' </summary>
    Private Sub dbtnChooseCountry_Click(sender As Object, e As RoutedEventArgs) Handles dbtnChooseCountry.Click
        With dbtnChooseCountry.ContextMenu
            .PlacementTarget = dbtnChooseCountry
            .Placement = Primitives.PlacementMode.Bottom
            .HasDropShadow = True
            .IsOpen = True
        End With
    End Sub

    ''' <summary>
    ''' Tag is the country code set in InitCountryContextMenu. It is stored under CountryFerien or
    ''' CountryFeiertage depending on Mode. InitControls then reloads that country's data and
    ''' rebuilds the region menu from it.
    ''' </summary>
    Private Sub cmsCountry_Click(sender As Object, e As RoutedEventArgs)
        Dim newCountry As String = CStr(sender.Tag)

        If Mode = "HLD" Then
            CurrCountryFerien = newCountry
            SaveSetting("DranoNia", "OlFeiertage", "CountryFerien", newCountry)
        Else
            CurrCountryFeiertage = newCountry
            SaveSetting("DranoNia", "OlFeiertage", "CountryFeiertage", newCountry)
        End If

        Call InitControls()
    End Sub

    Private Sub dbtnChooseBLKT_Click(sender As Object, e As RoutedEventArgs) Handles dbtnChooseBLKT.Click
        With dbtnChooseBLKT.ContextMenu
            .PlacementTarget = dbtnChooseBLKT
            .Placement = Primitives.PlacementMode.Bottom
            .HasDropShadow = True
            .IsOpen = True
        End With
    End Sub

    ''' <summary>
    ''' The clicked item's Tag holds the region abbreviation and its Header the shown region name,
    ''' both set in InitBLKTContextMenu.
    ''' </summary>
    Private Sub cmsBLKT_Click(sender As Object, e As RoutedEventArgs)
        Dim strInclFTsKey As String = ""
        Dim strBLKT As String = CStr(sender.Tag)
        Dim strBLKTName As String = CStr(sender.Header)
        Dim newBLKTName As String = ""

        If Mode = "HLD" Then
            ' In HLD mode for CH the menu header is kept as the name; in every other case the name
            ' comes from BLKTName for the abbreviation. The name, not the abbreviation, is saved,
            ' because InitControls reads this key back as a name and turns it into an abbreviation
            ' with BLKTKuerzel.
            newBLKTName = CStr(IIf(CurrCountryFerien = "CH", strBLKTName, BLKTName(CurrCountryFerien, strBLKT)))
            CurrBLKTNameFerien = newBLKTName
            CurrBLKTFerien = strBLKT
            SaveSetting("DranoNia", "OlFeiertage", CurrCountryFerien & "Ferien/BLKT", newBLKTName)
        Else
            newBLKTName = BLKTName(CurrCountryFeiertage, strBLKT)
            CurrBLKTNameFeiertage = newBLKTName
            CurrBLKTFeiertage = strBLKT
            SaveSetting("DranoNia", "OlFeiertage", CurrCountryFeiertage & "Feiertage/BLKT", newBLKTName)
        End If

        If Mode = "RLD" Then
            strInclFTsKey = CurrCountryFeiertage & "/InclFTs"
            ' Removing the key makes the next InitControls recompute the list with GetInclFTs for
            ' the newly chosen region and save it under the same key.
            DeleteSetting("DranoNia", "OlFeiertage", strInclFTsKey)
        End If

        ' Rebuilds labels, images and both menus so they show the new region, and in RLD mode
        ' regenerates the InclFTs setting just deleted.
        Call InitControls()
    End Sub

End Class
