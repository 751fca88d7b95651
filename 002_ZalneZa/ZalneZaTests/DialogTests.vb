''' <summary>
''' The WinForms dialogs, shown non-modally and driven through their own controls: the school
''' holiday overview, the public holiday editor and the category editor.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    Public Sub New()
        Aufraeumen()
        ' The dialogs open on the current country, state and year kept in these globals: Germany,
        ' Bayern, 2019.
        CurrCountry = "DE" : CurrCountryName = "Deutschland"
        CurrBLKT = "BY" : CurrBLKTName = "Bayern"
        CurrYear = 2019
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ResetRDOs()
        Aufraeumen()
    End Sub

    Private Shared Sub Ausloesen(c As Control, strMethode As String, e As EventArgs)
        ' Control's On… methods are protected, so they are called through reflection. This raises
        ' the event just as user input would.
        GetType(Control).GetMethod(strMethode, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub OverviewPaintsTheStatesHolidaysAndMarksLegendAndDays()
        Using frm As New frmFerienUebersicht
            frm.clBLKT.Text = CurrBLKTName
            ' The form is shown non-modally and DoEvents runs its load, so the grid is filled
            ' before the checks.
            frm.Show()
            Application.DoEvents()
            ' 1 August 2019: Bayern's Sommerferien (29.07.-09.09.2019); 15 July is a school day
            Dim zelle = frm.lvFerien.Items(0).SubItems(8)
            Assert.NotEqual(Color.White, zelle.BackColor)
            Assert.Equal(frm.lvFerien.BackColor, frm.lvFerien.Items(14).SubItems(7).BackColor)
            Dim lbl As Label = Nothing
            For i As Integer = 1 To 8
                ' There are eight legend boxes. Each box's Tag holds its label, and the label
                ' wanted is the visible one whose colour matches the cell.
                Dim pic As PictureBox = frm.pnlLegend.Controls("picLegend" & i)
                If pic.Visible AndAlso pic.BackColor = zelle.BackColor Then lbl = pic.Tag
            Next
            Assert.Equal("= Sommerferien 29.7.2019-9.9.2019", lbl.Text)

            Ausloesen(lbl, "OnMouseEnter", EventArgs.Empty)
            ' Hovering the label turns every cell of that period red, up to its last day on 9
            ' September. Leaving restores the colours.
            Assert.Equal(Color.Red, zelle.BackColor)
            Assert.Equal(Color.Red, frm.lvFerien.Items(8).SubItems(9).BackColor)
            Ausloesen(lbl, "OnMouseLeave", EventArgs.Empty)
            Assert.NotEqual(Color.Red, zelle.BackColor)

            Dim r As Rectangle = frm.lvFerien.Items(0).SubItems(8).Bounds
            ' The link also runs the other way: moving the mouse over a cell turns its legend
            ' label red.
            Ausloesen(frm.lvFerien, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, r.X + 2, r.Y + 2, 0))
            Assert.Equal(Color.Red, lbl.BackColor)

            ' another year and another country refill the grid
            frm.clYear.Text = "2020"
            ' Changing the year refills the grid. Row 26, sub-item 7 (27 July) was a school day in
            ' 2019 but is coloured in 2020.
            Assert.NotEqual(frm.lvFerien.BackColor, frm.lvFerien.Items(26).SubItems(7).BackColor)
            frm.clCountry.SelectedIndex = 1
            ' Switching country reloads the state list: Austria's nine states, starting with
            ' Burgenland.
            Assert.Equal(9, frm.clBLKT.Items.Count)
            Assert.Contains("Burgenland", frm.clBLKT.Text)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub OverviewIsRefusedForSwitzerland()
        CurrCountry = "CH"
        ' For Switzerland the overview is refused with one message naming the country.
        Dim texte = Dialoge(Sub() ShowFerienuebersicht())
        Assert.Contains("Schweiz", texte.Single)
    End Sub

    <Fact>
    Public Sub EditFeiertageTicksSavedSelectsByButtonsAndSaves()
        ' The saved list decides which items the editor ticks when it opens.
        SaveSetting("DranoNia", "OlFeiertage", "DE/InclFTs", "Neujahr;Karfreitag")
        FeiertageLaden("DE", 2020)
        Using frm As New frmEditFeiertage
            frm.Show()
            Application.DoEvents()
            Dim lv = frm.lvFeiertage
            Dim Eintrag = Function(strName As String) lv.Items.Cast(Of ListViewItem).Single(Function(li) li.Text = strName)
            ' There is one list item per loaded holiday. Sub-item 1 holds the date and sub-item 2
            ' the states, or "Alle".
            Assert.Equal(cntFeiertage, lv.Items.Count)
            Assert.True(Eintrag("Neujahr").Checked)
            Assert.False(Eintrag("Fronleichnam").Checked)
            Assert.Equal(MyDT2UserDT("11.06.2020"), Eintrag("Fronleichnam").SubItems(1).Text)
            Assert.Contains("Bayern", Eintrag("Fronleichnam").SubItems(2).Text)
            Assert.Equal("Alle", Eintrag("Neujahr").SubItems(2).Text)

            ' btnSelAuto ticks by the current state, Bayern: Fronleichnam but not Reformationstag.
            frm.btnSelAuto.PerformClick()
            Assert.True(Eintrag("Fronleichnam").Checked)
            Assert.False(Eintrag("Reformationstag").Checked)
            ' btnSelGFTs gives a different set: Fronleichnam is off and Pfingstmontag is on.
            frm.btnSelGFTs.PerformClick()
            Assert.False(Eintrag("Fronleichnam").Checked)
            Assert.True(Eintrag("Pfingstmontag").Checked)
            frm.btnSelNone.PerformClick()
            Assert.DoesNotContain(lv.Items.Cast(Of ListViewItem), Function(li) li.Checked)
            frm.btnSelAll.PerformClick()
            Eintrag("Buß- und Bettag").Checked = False
            ' Grouping puts ticked items into group 0 and unticked ones into group 1.
            Ausloesen(frm.cbGroup, "OnClick", EventArgs.Empty)
            Assert.True(lv.ShowGroups)
            Assert.Equal(cntFeiertage - 1, lv.Groups(0).Items.Count)
            Assert.Same(Eintrag("Buß- und Bettag"), lv.Groups(1).Items(0))

            ' btnDoIt saves the ticked names in list order, so Neujahr comes first and the
            ' unticked day is left out.
            frm.btnDoIt.PerformClick()
            Dim strGespeichert As String = GetSetting("DranoNia", "OlFeiertage", "DE/InclFTs")
            Assert.StartsWith("Neujahr;", strGespeichert)
            Assert.Contains("Fronleichnam", strGespeichert)
            Assert.DoesNotContain("Buß- und Bettag", strGespeichert)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub EditCatsAddsRenamesColoursShortcutsAndDeletes()
        Dim app As New Microsoft.Office.Interop.Outlook.Application
        ' The category editor works on gobjRDO, so the add-in must be started first.
        OutlookHost.OutlookHost.StartAddin(app)
        Using frm As New frmEditCats
            frm.Show()
            Application.DoEvents()
            Dim Kategorien As RDOCategories = gobjRDO.Categories

            ' "=Urlaub" fills the input box and "Anlegen" confirms. A new category gets colour 1
            ' and becomes selected.
            Dialoge(Sub() frm.btnAdd.PerformClick(), "=Urlaub", "Anlegen")
            Assert.Equal(1, CInt(Kategorien("Urlaub").Color))
            Assert.Equal("Urlaub", frm.lvMasterCats.SelectedItems(0).Text)
            ' A second add with the same name opens a second dialog, texte(1), that reports the
            ' name already exists. It is closed because no answers are left.
            Dim texte = Dialoge(Sub() frm.btnAdd.PerformClick(), "=Urlaub", "Anlegen")
            Assert.Contains("bereits vorhanden", texte(1))

            Dialoge(Sub() frm.btnRename.PerformClick(), "=Ferien", "Umbenennen")
            Assert.Null(Kategorien("Urlaub"))
            Assert.NotNull(Kategorien("Ferien"))

            ' one of the profile's six default categories
            Dim Waehlen = Sub(strName As String) frm.lvMasterCats.Items.Cast(Of ListViewItem).Single(Function(li) li.Text = strName).Selected = True
            Waehlen("Blaue Kategorie")
            ' Colour buttons carry their colour number in Tag. Tag "5" sets colour 5, and
            ' btnColorNone sets -1.
            Dim btnFarbe As Button = frm.grpColors.Controls.Cast(Of Control).OfType(Of Button).Single(Function(b) CStr(b.Tag) = "5")
            btnFarbe.PerformClick()
            Assert.Equal(5, CInt(Kategorien("Blaue Kategorie").Color))
            frm.btnColorNone.PerformClick()
            Assert.Equal(-1, CInt(Kategorien("Blaue Kategorie").Color))

            ' Choosing index 3 sets ShortcutKey 3 at once, and the list shows it as "Strg+F4".
            frm.clShortcut.SelectedIndex = 3
            Assert.Equal(3, CInt(Kategorien("Blaue Kategorie").ShortcutKey))
            Assert.Equal("Strg+F4", frm.lvMasterCats.SelectedItems(0).SubItems(1).Text)
            Waehlen("Ferien")
            ' A shortcut already in use is refused with a message naming its holder. The combo
            ' goes back to 0 and the key is not set.
            texte = Dialoge(Sub() frm.clShortcut.SelectedIndex = 3)
            Assert.Contains("bereits für die Kategorie 'Blaue Kategorie'", texte.Single)
            Assert.Equal(0, frm.clShortcut.SelectedIndex)
            Assert.Equal(0, CInt(Kategorien("Ferien").ShortcutKey))

            Waehlen("Blaue Kategorie")
            ' Deleting asks first. "Nein" keeps the category, and "Ja" removes it from the store
            ' and from the list.
            Dialoge(Sub() frm.btnDelete.PerformClick(), "Nein")
            Assert.NotNull(Kategorien("Blaue Kategorie"))
            Dialoge(Sub() frm.btnDelete.PerformClick(), "Ja")
            Assert.Null(Kategorien("Blaue Kategorie"))
            Assert.DoesNotContain(frm.lvMasterCats.Items.Cast(Of ListViewItem), Function(li) li.Text = "Blaue Kategorie")
            frm.Close()
        End Using
    End Sub

End Class
