' Lets the user choose which holidays of the current country are included. On load, it fills a
' checkable list from arrFeiertage and checks each holiday whose description appears in the stored
' semicolon list for that country. btnDoIt writes the checked descriptions back under the same
' settings key. Each item's check state sets its text colour (black or gray) and its group
' (Groups(0) for checked, Groups(1) for unchecked). The selection buttons set many checks at once,
' and cbGroup switches the grouped display on or off.
Option Explicit On

Public Class frmEditFeiertage

    ''' <summary>
    ''' Stays True until Load finishes, so ItemCheck ignores the Checked changes made by the load
    ''' loop, which sets colour and group itself.
    ''' </summary>
    Private Startup As Boolean = True

    Public Sub New()
        Application.EnableVisualStyles()
        InitializeComponent()
    End Sub

    Private Sub frmEditFeiertage_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim index As Integer
        Dim i As Integer
        Dim FTDescr As String
        Dim S As String
        Dim BLs As String = ""
        Dim sBLs As Object
        Dim bLI As ListViewItem
        Dim bCH As ColumnHeader

        On Error Resume Next

        Startup = True

        ' Skalierung von 96dpi berücksichtigen
        SetFormOptics(Me, False, Nothing, False)

        lblCountry.Text = CurrCountryName
        Select Case CurrCountry
            Case "DE"
                picCountry.Image = My.Resources.Germany_24
            Case "AT"
                picCountry.Image = My.Resources.Austria_24
            Case "CH"
                picCountry.Image = My.Resources.Switzerland_24
        End Select
        lblCountry.Left = picCountry.Bounds.Right + 6

        lblBLKT.Text = CurrBLKTName
        S = CurrCountry & "_" & CurrBLKT
        ' The image is looked up by the name "<country>_<region code>"; ResourceManager.GetObject
        ' returns Nothing when no such resource exists, which leaves the picture empty.
        picBLKT.Image = CType(My.Resources.ResourceManager.GetObject(S), Drawing.Image)
        lblBLKT.Left = picBLKT.Bounds.Right + 6

        strInclFTs = GetSetting("DranoNia", "OlFeiertage", CurrCountry & "/InclFTs", "") & ";"

        With lvFeiertage

            .Items.Clear()

            chDescr.Width = 170
            chDate.Width = 80
            ' The third column takes the remaining width, which is the list width minus the scroll
            ' bar, 170 and 80.
            chBLs.Width = .Width - SystemInformation.VerticalScrollBarWidth - chDescr.Width - chDate.Width

            For Each bCH In .Columns
                bCH.Tag = bCH.Width
            Next

            ' arrFeiertage is read from index 1 through cntFeiertage.
            For index = 1 To cntFeiertage
                FTDescr = arrFeiertage(index).Bezeichnung
                bLI = .Items.Add(FTDescr)
                bLI.SubItems.Add(arrFeiertage(index).Termin)
                BLs = "Alle"
                S = arrFeiertage(index).Bundesland

                ' For 2017 only, Reformationstag is treated as a holiday in every region, whatever
                ' its Bundesland field holds.
                If arrFeiertage(index).Bezeichnung = "Reformationstag" And CurrYear = 2017 Then
                    S = "*"
                End If

                If S <> "*" Then
                    sBLs = Split(S, ";")
                    BLs = ""
                    For i = 0 To UBound(sBLs)
                        BLs &= BLKTName(CurrCountry, sBLs(i)) & ", "
                    Next

                    If BLs <> "" Then BLs = Strings.Left(BLs, Len(BLs) - 2)
                End If

                bLI.Checked = strInclFTs.Contains(FTDescr & ";")

                bLI.SubItems.Add(BLs)
                ' IIf returns Object, hence the CType.
                bLI.ForeColor = CType(IIf(bLI.Checked, Color.Black, Color.Gray), Color)
                bLI.Group = CType(IIf(bLI.Checked, .Groups(0), .Groups(1)), ListViewGroup)

            Next

            ' Groups are assigned but stay hidden until cbGroup is checked.
            .ShowGroups = False

        End With

        Startup = False

    End Sub


    Private Sub lvFeiertage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvFeiertage.SelectedIndexChanged
    End Sub

    Private Sub lvFeiertage_ColumnWidthChanging(sender As Object, e As ColumnWidthChangingEventArgs) Handles lvFeiertage.ColumnWidthChanging
        ' Column resizing by the user is blocked by cancelling the change and keeping the current
        ' width.
        e.Cancel = True
        e.NewWidth = lvFeiertage.Columns(e.ColumnIndex).Width
    End Sub

    Private Sub lvFeiertage_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) _
        Handles lvFeiertage.ItemCheck

        If Startup = True Then Exit Sub
        With lvFeiertage
            ' e.NewValue is used because the item's Checked property still holds the old state
            ' while ItemCheck runs.
            .Items(e.Index).ForeColor = CType(IIf(e.NewValue = CheckState.Checked, Color.Black, Color.Gray), Color)
            .Items(e.Index).Group = CType(IIf(e.NewValue = CheckState.Checked, .Groups(0), .Groups(1)), ListViewGroup)
        End With

    End Sub

    ''' <summary>
    ''' One handler serves four buttons, told apart by sender; btnSelAuto takes the last branch.
    ''' </summary>
    Private Sub btnSelXXX_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnSelAll.Click, btnSelNone.Click, btnSelGFTs.Click, btnSelAuto.Click

        Dim BLs As String
        Dim Index As Integer
        Dim BLKTSelected As Boolean = False

        On Error Resume Next

        With lvFeiertage
            For Index = 0 To .Items.Count - 1

                If sender Is btnSelAll Then
                    .Items(Index).Checked = True
                Else

                    If sender Is btnSelNone Then
                        .Items(Index).Checked = False
                    Else

                        If sender Is btnSelGFTs Then
                            ' Checks only holidays whose region column starts with "Alle", that
                            ' is, those valid everywhere.
                            BLs = .Items(Index).SubItems(2).Text
                            If BLs.StartsWith("Alle") Then
                                .Items(Index).Checked = True
                            Else
                                .Items(Index).Checked = False
                            End If
                        Else
                            ' The added ", " lets the last name match the ", X," pattern: "A, B"
                            ' becomes ", A, B, ", so a region named B matches ", B,".
                            BLs = .Items(Index).SubItems(2).Text & ", "
                            If BLs.StartsWith("Alle") Then
                                .Items(Index).Checked = True
                            Else
                                ' The column holds region names, but both the code and the name of
                                ' the current region are tested.
                                ' A leading ", " keeps "Sachsen" from matching inside "Niedersachsen".
                                BLKTSelected = ((", " & BLs).Contains(", " & CurrBLKT & ",")) Or ((", " & BLs).Contains(", " & CurrBLKTName & ","))
                                .Items(Index).Checked = BLKTSelected
                            End If
                        End If
                    End If
                End If

                .Items(Index).Group = CType(IIf(.Items(Index).Checked, .Groups(0), .Groups(1)), ListViewGroup)

            Next

            ' With an empty list, Items(0) raises an error that On Error Resume Next skips.
            .Items(0).Selected = True
            .SelectedItems(0).EnsureVisible()

        End With
    End Sub

    Private Sub cbtnGroup_Click(sender As Object, e As EventArgs) Handles cbGroup.Click

        On Error Resume Next

        Dim Index As Integer

        With lvFeiertage
            .SelectedItems.Clear()
            DoEvents()

            If cbGroup.Checked Then
                For Index = 0 To .Items.Count - 1
                    ' Groups are reassigned from the current check states before they are shown.
                    .Items(Index).Group = CType(IIf(.Items(Index).Checked, .Groups(0), .Groups(1)), ListViewGroup)
                Next Index
                .ShowGroups = True
                .Refresh()
            Else
                .ShowGroups = False
            End If

            DoEvents()

            ' Selects the first checked item, or the first unchecked one if no item is checked.
            If .Groups(0).Items.Count > 0 Then
                .Groups(0).Items(0).Selected = True
            ElseIf .Groups(1).Items.Count > 0 Then
                .Groups(1).Items(0).Selected = True
            End If

            If .SelectedItems.Count > 0 Then _
                .SelectedItems(0).EnsureVisible()

            DoEvents()

        End With


    End Sub

    Private Sub btnDoIt_Click(sender As Object, e As EventArgs) Handles btnDoIt.Click

        On Error Resume Next

        Dim strBLs As String = ""

        With lvFeiertage
            For Each LI As ListViewItem In .Items
                If LI.Checked Then
                    ' Stores the holiday descriptions, the same text Load matches against.
                    strBLs &= LI.Text & ";"
                End If
            Next
        End With

        ' The trailing ";" is removed, and an empty string is saved when nothing is checked; Load
        ' adds the ";" back when it reads the setting.
        If strBLs <> "" Then strBLs = Strings.Left(strBLs, Len(strBLs) - 1)
        SaveSetting("DranoNia", "OlFeiertage", CurrCountry & "/InclFTs", strBLs)

    End Sub
End Class
