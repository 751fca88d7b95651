' Shows a year calendar of school holidays for one region. A country list, a year list and a
' region list drive FillList, which rebuilds a 31-row by 12-month ListView and colors each holiday
' period found in the shared arrFerien table. Load picks the saved country, whose change handler
' reloads data and refills the region list, and selecting a region or year calls FillList again.
' The Startup flag keeps the year handler quiet until Load ends. FillList also fills up to eight
' legend swatch and label pairs and links each pair through Tag, which the mouse handlers use to
' highlight matching cells and legend entries.
Imports System.Threading
Imports System.Globalization

Public Class frmFerienUebersicht

#Region " Members "
    ''' <summary>
    ''' Starts True so the year handler ignores the clYear.Text assignment in HandleCreated, which
    ''' runs before Load; Load clears it once country and region are set.
    ''' </summary>
    Private Startup As Boolean = True
    ''' <summary>
    ''' Palette indexed by the holiday counter k in FillList; k starts at 1, so index 0 (white) is
    ''' never painted and indexes 1 to 8 match the eight legend slots.
    ''' </summary>
    Private arrColors() As Color = {Color.White, Color.FromArgb(255, 255, 204), Color.FromArgb(204, 255, 204), Color.FromArgb(255, 204, 204), Color.FromArgb(166, 202, 240), Color.Moccasin, Color.Thistle, Color.Beige, Color.PaleTurquoise}
    Private ThisCountry As String
    Private ThisCountryName As String
    Private ThisYear As Integer
    ''' <summary>
    ''' Holds no images; assigned as the grid's SmallImageList, its 24x24 image size sets the row
    ''' height.
    ''' </summary>
    Private ilDummy As ImageList = New System.Windows.Forms.ImageList() With _
                                                     {.ImageSize = New Size(24, 24), _
                                                      .ColorDepth = ColorDepth.Depth32Bit}
    ''' <summary>
    ''' Cells currently highlighted for a hovered legend entry; their shared original color is kept
    ''' in clrMarkedSubitems so they can be restored.
    ''' </summary>
    Private arrMarkedSubitems As List(Of ListViewItem.ListViewSubItem) = New List(Of ListViewItem.ListViewSubItem)
    Private clrMarkedSubitems As Color = Color.Transparent
    ''' <summary>
    ''' Created on first use in FillList and reused across refills.
    ''' </summary>
    Private fntDays As Font

#End Region

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Application.EnableVisualStyles()
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.

    End Sub

    Private Sub frmFerienUebersicht_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        On Error Resume Next

        Dim i As Integer
        Dim ci As ImageComboBoxItem

        ' Item order matters: Load and clCountry_SelectedIndexChanged treat index 0 as DE and
        ' index 1 as AT.
        With clCountry
            .Items.Clear()
            ci = New ImageComboBoxItem("  Deutschland", My.Resources.Germany_16, "DE")
            .Items.Add(ci)
            ci = New ImageComboBoxItem("  Österreich", My.Resources.Austria_16, "AT")
            .Items.Add(ci)
        End With

        With clYear
            .Items.Clear()
            For i = MinJahrFerien To MaxJahrFerien
                .Items.Add(i.ToString)
            Next
            ' Prefers CurrYear when it lies between MinJahrFerien and MaxJahrFerien, otherwise the
            ' clock's year; Startup is still True, so this does not fill the grid yet.
            If CurrYear >= MinJahrFerien And CurrYear <= MaxJahrFerien Then
                .Text = CurrYear.ToString
            Else
                .Text = Now.Year.ToString
            End If
        End With

    End Sub

    Private Sub pnlMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint

    End Sub

    Private Sub frmFerienUebersicht_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        Dim strCountry As String

        Startup = True

        SetFormOptics(Me, False, Nothing, False)
        picDummy.Location = lvFerien.Location
        picDummy.Size = lvFerien.Size

        ThisYear = CurrYear

        ' Reads the saved country code (default "DE") from the VB registry settings; any code
        ' other than DE or AT leaves the country unselected.
        strCountry = GetSetting("DranoNia", "OlFeiertage", "Country", "DE")
        Select Case strCountry
            Case "DE"
                ' Setting the index fires clCountry_SelectedIndexChanged, whose region selection
                ' already runs FillList with ThisYear = CurrYear.
                clCountry.SelectedIndex = 0
            Case "AT"
                clCountry.SelectedIndex = 1
        End Select

        Startup = False
        ' Called directly with Startup now False, so the grid is rebuilt for the year shown in
        ' clYear, which may differ from CurrYear.
        clYear_SelectedIndexChanged(clYear, Nothing)

    End Sub

    ''' <summary>
    ''' Builds legend and tooltip text: the name, then the dates with "~" shown as "-" and leading
    ''' zeros removed. Example: "Sommer" with "01.07.2024~05.08.2024" becomes "Sommer
    ''' 01.7.2024-5.8.2024" after the ".0" and "-0" steps, then "Sommer 1.7.2024-5.8.2024" after the
    ''' " 0" step.
    ''' </summary>
    Public Function LegendTermine(ByVal Feriendata As tFerien) As String

        Dim strTermine As String

        strTermine = Feriendata.Bezeichnung & " " & Replace(Feriendata.Termine, "~", "-")
        strTermine = Replace(strTermine, ".0", ".")
        strTermine = Replace(strTermine, "-0", "-")
        strTermine = Replace(strTermine, ",0", ",")
        strTermine = Replace(strTermine, " 0", " ")
        ' Runs after the ",0" step so every comma-separated date has already lost its leading
        ' zero.
        strTermine = Replace(strTermine, ",", ", ")
        ' A leading zero at the very start only occurs when the name itself begins with 0.
        If strTermine.StartsWith("0") Then
            strTermine = Mid(strTermine, 2)
        End If
        Return strTermine

    End Function

    ''' <summary>
    ''' Rebuilds the grid for ThisYear and the selected region: one row per day number, one column
    ''' per month, each holiday of that region and year in its own palette color, then fills the
    ''' legend. On Error Resume Next swallows failures, so a failing step leaves the grid partly
    ''' built.
    ''' </summary>
    Public Sub FillList()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim iDay As Integer
        Dim iMonth As Integer
        Dim strBLKT As String
        Dim strTermine As String
        Dim strLastFerien As String
        Dim StrTmp As String = ""
        Dim arrColorCodes As ArrayList = New ArrayList
        Dim arrTmp As Object
        Dim arrDates As Object
        Dim datFerienStart As Date
        Dim datFerienEnde As Date
        Dim datCurrDay As Date
        Dim clmFerien As ColumnHeader
        Dim litFerien As ListViewItem = Nothing
        Dim lsiFerien As ListViewItem.ListViewSubItem
        Dim fiFerien As tFerien
        Dim strFerienName As String

        On Error Resume Next

        ' Month and weekday names below and the string-to-date conversions of the holiday dates
        ' follow this culture.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(LangCode)
        My.Application.ChangeUICulture(LangCode)
        My.Application.ChangeCulture(LangCode)

        With lvFerien
            .BeginUpdate()

            .Items.Clear()
            .Columns.Clear()
            .SmallImageList = ilDummy

            For i = 0 To 12
                If i = 0 Then
                    ' Column 0 holds the item text and is hidden at width 0, so a subitem index
                    ' equals its month number.
                    clmFerien = .Columns.Add("", "", 0)
                Else
                    datCurrDay = DateSerial(ThisYear, i, 1)
                    clmFerien = .Columns.Add("", Format(datCurrDay, "MMMM"), 24)
                    clmFerien.TextAlign = HorizontalAlignment.Center
                End If
            Next

            For k = 1 To 31
                For j = 1 To 12
                    If j = 1 Then
                        ' A new row starts at January and is added only after December.
                        litFerien = New ListViewItem("")
                        litFerien.Text = ""
                        litFerien.UseItemStyleForSubItems = False
                    End If
                    datCurrDay = DateSerial(ThisYear, j, 1)
                    iDay = Date.DaysInMonth(datCurrDay.Year, datCurrDay.Month)
                    If iDay >= k Then
                        datCurrDay = DateSerial(ThisYear, j, k)
                        ' Abbreviated weekday plus day number, e.g. "Mo, 5." in a German culture.
                        lsiFerien = litFerien.SubItems.Add(Format(datCurrDay, "ddd") & ", " & Format(datCurrDay, "d."))
                        ' One font serves every day cell of the form.
                        If fntDays Is Nothing Then fntDays = New Font(lsiFerien.Font.Name, 7)
                        lsiFerien.Font = fntDays
                        ' Weekends get red text; the legend MouseEnter and MouseLeave handlers
                        ' rely on this when restoring cells.
                        If datCurrDay.DayOfWeek = DayOfWeek.Saturday Then
                            lsiFerien.ForeColor = Color.Red
                        ElseIf datCurrDay.DayOfWeek = DayOfWeek.Sunday Then
                            lsiFerien.ForeColor = Color.Red
                        End If
                    Else
                        ' Days past the month's end still get an empty cell so every row keeps 12
                        ' subitems aligned with the months, e.g. day 30 of February.
                        lsiFerien = litFerien.SubItems.Add("")
                    End If
                Next
                .Items.Add(litFerien)
            Next
            ' Every month column gets the same width: list width minus the auto-sized January
            ' width, divided by 12. Example: width 900 and January 60 give CInt(840 / 12) = 70.
            ' Tag keeps the width for lvFerien_ColumnWidthChanging.
            .Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            .Columns(1).Tag = .Columns(1).Width
            Dim intColWidth As Integer
            intColWidth = CInt((.Width - .Columns(1).Width) / (.Columns.Count - 1))
            For i = 1 To .Columns.Count - 1
                .Columns(i).Width = intColWidth
                .Columns(i).Tag = .Columns(i).Width
            Next

            ' Done flags are reset so each refill considers every entry again.
            For i = 1 To cntFerien
                arrFerien(i).Done = False
            Next

            ' Region code stored as the item's value when clBLKT was filled.
            strBLKT = clBLKT.SelectedItem.Tag
            k = 0
            strLastFerien = ""

            ' Keeps only entries of the chosen region whose dates contain "." plus the year.
            ' Consecutive entries with the same name share one color and legend line, a new name
            ' takes the next color, and the loop stops once colors 1 to 8 are used up.
            For i = 1 To cntFerien
                fiFerien = arrFerien(i)
                If fiFerien.Done Then
                    Continue For
                ElseIf strBLKT <> fiFerien.BLKTKuerzel Then
                    Continue For
                ElseIf InStr(fiFerien.Termine, "." & ThisYear) = 0 Then
                    Continue For
                End If

                If strLastFerien <> fiFerien.Bezeichnung Then
                    strLastFerien = fiFerien.Bezeichnung
                    k = k + 1
                    If k > arrColors.Length - 1 Then
                        Exit For
                    End If

                    ' StrTmp keeps this text for following entries of the same name and becomes
                    ' the row tooltip.
                    StrTmp = LegendTermine(fiFerien)
                    arrColorCodes.Add(StrTmp & "|" & k)
                End If
                arrFerien(i).Done = True

                strFerienName = fiFerien.Bezeichnung
                strTermine = fiFerien.Termine

                ' Dates are a comma-separated list of single days or "start~end" ranges, turned
                ' into Date by implicit conversion.
                arrDates = Split(strTermine, ",")
                For j = 0 To UBound(arrDates)
                    If InStr(arrDates(j), "~") Then
                        arrTmp = Split(arrDates(j), "~")
                        datFerienStart = arrTmp(0)
                        datFerienEnde = arrTmp(1)
                    Else
                        datFerienStart = arrDates(j)
                        datFerienEnde = arrDates(j)
                    End If
                    datCurrDay = datFerienStart
                    ' The end date is inclusive and days outside ThisYear are skipped, so
                    ' 23.12.2024~06.01.2025 colors only 1 to 6 January when ThisYear is 2025.
                    Do Until datCurrDay > datFerienEnde
                        If datCurrDay.Year = ThisYear Then
                            iDay = datCurrDay.Day - 1
                            iMonth = datCurrDay.Month

                            ' Row is day minus one, subitem is the month; the tooltip belongs to
                            ' the whole row, so the last holiday painted in that day row wins.
                            lvFerien.Items(iDay).SubItems(iMonth).BackColor = arrColors(k)
                            lvFerien.Items(iDay).ToolTipText = StrTmp
                        End If
                        datCurrDay = datCurrDay.AddDays(1)
                    Loop
                Next
            Next
            .EndUpdate()
        End With

        ' Fills the eight legend slots by control name and hides unused ones; each swatch and
        ' label point to each other through Tag, which the mouse handlers read.
        For i = 1 To 8
            If i > arrColorCodes.Count Then
                Me.pnlLegend.Controls("picLegend" & i).Visible = False
                Me.pnlLegend.Controls("lblLegend" & i).Visible = False
                Continue For
            End If

            arrTmp = Split(arrColorCodes(i - 1), "|")
            ' The part after "|" is the color index k, converted implicitly.
            Me.pnlLegend.Controls("picLegend" & i).BackColor = arrColors(arrTmp(1))
            Me.pnlLegend.Controls("lblLegend" & i).Text = "= " & arrTmp(0)
            Me.pnlLegend.Controls("picLegend" & i).Visible = True
            Me.pnlLegend.Controls("lblLegend" & i).Visible = True
            Me.pnlLegend.Controls("picLegend" & i).Tag = Me.pnlLegend.Controls("lblLegend" & i)
            Me.pnlLegend.Controls("lblLegend" & i).Tag = Me.pnlLegend.Controls("picLegend" & i)
        Next

        Call DoEvents()
        Return

    End Sub

    Private Sub clYear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clYear.SelectedIndexChanged

        ' Ignored during startup and while the text is empty.
        If Startup Or clYear.Text = "" Then Return

        ThisYear = CInt(clYear.Text)
        Call FillList()

    End Sub

    ''' <summary>
    ''' Switches to the selected country's region codes, loads its data and repopulates clBLKT,
    ''' whose selection triggers FillList.
    ''' </summary>
    Private Sub clCountry_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clCountry.SelectedIndexChanged
        Dim strImgId As String
        Dim strBL As String
        Dim img As Image = Nothing
        Dim arrBLKT As Object = Nothing
        Dim ci As ImageComboBoxItem
        Dim strBLKTName As String
        Dim strBLKTTyp As String

        On Error Resume Next

        Select Case clCountry.SelectedIndex
            Case 0
                arrBLKT = arrBLKuerzelDE
                ThisCountry = "DE"
                ThisCountryName = "Deutschland"
                strBLKTTyp = "Bundesland"
            Case 1
                arrBLKT = arrBLKuerzelAT
                ThisCountry = "AT"
                ThisCountryName = "Österreich"
                strBLKTTyp = "Bundesland"
            ' Any index other than 0 or 1 selects the Swiss canton list.
            Case Else
                arrBLKT = arrKTKuerzelCH
                ThisCountry = "CH"
                ThisCountryName = "Schweiz"
                strBLKTTyp = "Kanton"
        End Select
        lblBLKT.Text = strBLKTTyp & ":"
        ' Keeps the region list just right of the label, whose width depends on the label text.
        clBLKT.Left = lblBLKT.Bounds.Right + clBLKT.Margin.Left

        ' These run before the region list is rebuilt, because the selection set below fires
        ' clBLKT_SelectedIndexChanged and with it FillList.
        Call FerienLaden(ThisCountry)
        Call FeiertageLaden(ThisCountry, ThisYear, False)

        strBLKTName = CurrBLKTName

        With clBLKT
            .Items.Clear()

            ' Each entry is "code;name"; the flag resource is named country, underscore and code.
            For Each strBL In arrBLKT
                strImgId = ThisCountry & "_" & Split(strBL, ";")(0)
                img = CType(My.Resources.ResourceManager.GetObject(strImgId), System.Drawing.Image)
                ' Flags 10 pixels high are centered in a 16x16 bitmap: DrawImage takes destination
                ' then source, so the whole 16x10 image lands at rows 3 to 12, leaving 3
                ' transparent rows above and below.
                If img.Height = 10 Then
                    Dim thumb As Bitmap = New Bitmap(img)
                    Dim bm As New Bitmap(16, 16)
                    Dim dest As Rectangle = New Rectangle(0, 0, 16, 10)
                    Dim src As Rectangle = New Rectangle(0, 3, 16, 10)


                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(thumb, src, dest, GraphicsUnit.Pixel)
                    g.Dispose()
                    thumb.Dispose()

                    img = bm
                End If
                ' Text is padded with three spaces, so a saved name gets the same padding below
                ' before it is matched.
                ci = New ImageComboBoxItem("   " & Split(strBL, ";")(1), img, Split(strBL, ";")(0))
                .Items.Add(ci)
            Next

            ' Restores the saved region by its text; if nothing matches, SelectedIndex stays -1
            ' and falls back to the first region.
            If strBLKTName.Trim <> "" Then
                .Text = "   " & strBLKTName.Trim
            ElseIf CurrBLKTName <> "" Then
                .Text = "   " & CurrBLKTName
            Else
                .SelectedIndex = 0
            End If

            If .SelectedIndex = -1 Then .SelectedIndex = 0

        End With

    End Sub

    Private Sub clBLKT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clBLKT.SelectedIndexChanged
        On Error Resume Next

        Call FillList()

    End Sub

    Private Sub lvFerien_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles lvFerien.ColumnWidthChanging
        On Error Resume Next

        e.Cancel = True
        ' Cancels every user resize and keeps the width stored in Tag by FillList.
        e.NewWidth = lvFerien.Columns.Item(e.ColumnIndex).Tag
    End Sub

    Private Sub lvFerien_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFerien.SelectedIndexChanged
        ' Moves focus to btnDone whenever the grid selection changes.
        btnDone.Focus()
    End Sub

    ''' <summary>
    ''' Highlights the legend label whose swatch color equals the hovered cell's background and
    ''' resets the others; only swatches whose Tag holds a non-string object, the label linked in
    ''' FillList, are considered.
    ''' </summary>
    Private Sub lvFerien_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFerien.MouseMove
        Dim picBox As PictureBox
        Dim lblLegend As Label
        Dim Item As ListViewItem
        Dim subItem As ListViewItem.ListViewSubItem
        Dim pic(7) As PictureBox

        pic(0) = picLegend1
        pic(1) = picLegend2
        pic(2) = picLegend3
        pic(3) = picLegend4
        pic(4) = picLegend5
        pic(5) = picLegend6
        pic(6) = picLegend7
        pic(7) = picLegend8

        On Error Resume Next

        Item = lvFerien.HitTest(e.X, e.Y).Item

        If Item Is Nothing Then
            Return
        End If
        subItem = Item.GetSubItemAt(e.X, e.Y)
        If subItem Is Nothing Then Exit Sub

        For Each picBox In pic
            If Not picBox.Tag Is Nothing And TypeName(picBox.Tag) <> "String" Then
                If picBox.BackColor = subItem.BackColor Then
                    lblLegend = CType(picBox.Tag, Label)
                    lblLegend.BackColor = Color.Red
                    lblLegend.ForeColor = Color.White
                Else
                    lblLegend = CType(picBox.Tag, Label)
                    lblLegend.BackColor = Color.Transparent
                    lblLegend.ForeColor = Color.Black
                End If
            End If
        Next
        Call DoEvents()
        Return
    End Sub

    ''' <summary>
    ''' Resets all eight legend labels when the mouse leaves the grid.
    ''' </summary>
    Private Sub lvFerien_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFerien.MouseLeave
        Dim lblLegend As Label
        Dim lbl(7) As Label

        lbl(0) = lblLegend1
        lbl(1) = lblLegend2
        lbl(2) = lblLegend3
        lbl(3) = lblLegend4
        lbl(4) = lblLegend5
        lbl(5) = lblLegend6
        lbl(6) = lblLegend7
        lbl(7) = lblLegend8

        For Each lblLegend In lbl
            lblLegend.ForeColor = Color.Black
            lblLegend.BackColor = Color.Transparent
        Next

        Return
    End Sub

    Private Sub lblLegend1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLegend1.Click

    End Sub

    ''' <summary>
    ''' Highlights every grid cell of the hovered legend color: first restores cells marked earlier,
    ''' then reads the color from the swatch linked in sender.Tag.
    ''' </summary>
    Private Sub lblLegendX_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLegend1.MouseEnter, _
                                                                                                          lblLegend2.MouseEnter, _
                                                                                                          lblLegend3.MouseEnter, _
                                                                                                          lblLegend4.MouseEnter, _
                                                                                                          lblLegend5.MouseEnter, _
                                                                                                          lblLegend6.MouseEnter, _
                                                                                                          lblLegend7.MouseEnter, _
                                                                                                          lblLegend8.MouseEnter


        Dim bScrolled As Boolean = False
        Dim clrLegend As Color
        Dim litFerien As ListViewItem
        Dim lsiFerien As ListViewItem.ListViewSubItem

        On Error Resume Next

        With lvFerien
            .BeginUpdate()

            For Each lsiFerien In arrMarkedSubitems
                lsiFerien.BackColor = clrMarkedSubitems
                ' Restores red text for cells whose weekday abbreviation starts with S, matching
                ' FillList's weekend coloring when both weekend abbreviations start with S, as in
                ' German.
                lsiFerien.ForeColor = IIf(lsiFerien.Text.StartsWith("S"), Color.Red, Color.Black)
            Next

            clrLegend = sender.Tag.BackColor
            arrMarkedSubitems.Clear()

            For Each litFerien In .Items
                For Each lsiFerien In litFerien.SubItems
                    If lsiFerien.BackColor = clrLegend Then
                        lsiFerien.BackColor = Color.Red
                        lsiFerien.ForeColor = Color.White
                        arrMarkedSubitems.Add(lsiFerien)
                        If Not bScrolled Then
                            bScrolled = True
                            ' Only the first matching row is scrolled into view.
                            litFerien.EnsureVisible()
                        End If
                    End If
                Next
            Next

            ' Stored only when cells were marked, so the restore color always belongs to the cells
            ' in arrMarkedSubitems.
            If arrMarkedSubitems.Count > 0 Then clrMarkedSubitems = clrLegend
            .EndUpdate()
        End With

        sender.BackColor = Color.Red
        sender.ForeColor = Color.White

    End Sub

    ''' <summary>
    ''' Restores the marked cells and the label; arrMarkedSubitems is kept until the next MouseEnter
    ''' replaces it.
    ''' </summary>
    Private Sub lblLegendX_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLegend1.MouseLeave, _
                                                                                                         lblLegend2.MouseLeave, _
                                                                                                         lblLegend3.MouseLeave, _
                                                                                                         lblLegend4.MouseLeave, _
                                                                                                         lblLegend5.MouseLeave, _
                                                                                                         lblLegend6.MouseLeave, _
                                                                                                         lblLegend7.MouseLeave, _
                                                                                                         lblLegend8.MouseLeave

        Dim lsiFerien As ListViewItem.ListViewSubItem

        On Error Resume Next

        With lvFerien
            .BeginUpdate()

            For Each lsiFerien In arrMarkedSubitems
                lsiFerien.BackColor = clrMarkedSubitems
                lsiFerien.ForeColor = IIf(lsiFerien.Text.StartsWith("S"), Color.Red, Color.Black)
            Next

            .EndUpdate()
        End With

        sender.BackColor = Color.Transparent
        sender.ForeColor = Color.Black

    End Sub

End Class
