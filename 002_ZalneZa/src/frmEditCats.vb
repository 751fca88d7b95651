' A Windows Forms dialog that lists the categories of the Redemption session gobjRDO and lets the
' user change each one's colour and shortcut key, and add, delete and rename categories. Loading
' builds a 5 by 5 grid of colour buttons under btnColorNone, then FillMasterList fills the list
' view; selecting an entry highlights its colour button and sets the shortcut combo. The shared
' Startup flag keeps clShortcut_SelectedIndexChanged from writing back changes the code makes
' itself. Colour and shortcut changes are stored in one of two ways, chosen by whether
' GetOutlookVersion returns 12.
#Region "Imports"
Imports System.Collections.Generic
Imports Microsoft.Office.Interop
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports Redemption
#End Region
Public Class frmEditCats
	''' <summary>
	''' While True, clShortcut_SelectedIndexChanged ignores index changes, so only choices made by
	''' the user are written to the category.
	''' </summary>
	Dim Startup As Boolean = True
	''' <summary>
	''' Makes the first-item selection in the Activated handler happen once only.
	''' </summary>
	Dim InitDone As Boolean = False
	''' <summary>
	''' Holds btnColorNone first, then the 25 generated buttons; each Tag is the colour code the
	''' button stands for, used both to highlight and to store the colour.
	''' </summary>
	Dim arrButtons As New List(Of Button)
	Public Sub New()

		' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
		System.Windows.Forms.Application.EnableVisualStyles()
		InitializeComponent()
		System.Windows.Forms.Application.EnableVisualStyles()
		' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

	End Sub
	''' <summary>
	''' Only the first activation with list entries selects the first item and focuses the list;
	''' later activations keep the user's selection.
	''' </summary>
	Private Sub frmEditCats_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		On Error Resume Next
		If lvMasterCats.Items.Count > 0 And Not InitDone Then
			InitDone = True
			lvMasterCats.Items(0).Selected = True
			MyBase.ActiveControl = lvMasterCats
			lvMasterCats.Focus()
		End If
	End Sub
	Private Sub frmEditCats_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		Startup = True
		With lvMasterCats
			.SmallImageList = gilIcons
			' The name column gets the list width minus the shortcut column, a vertical scrollbar
			' and 5 pixels, so both columns fit.
			chCatName.Width = .Width - chShortcut.Width - SystemInformation.VerticalScrollBarWidth - 5
		End With
		Dim cntPics As Integer = 1
		Dim cntTop, cntLeft, totWidth As Integer
		Dim btnNew As Button
		arrButtons.Add(btnColorNone)
		' Creates 5 rows of 5 buttons of 22 pixels below btnColorNone; cntPics runs from 1 to 25
		' and is both the image index and the Tag, leaving image 0 and Tag 0 to btnColorNone. Row
		' 2, column 3 gets 14, at btnColorNone.Left + 66.
		For cntTop = 0 To 4
			For cntLeft = 0 To 4
				btnNew = New Button
				grpColors.Controls.Add(btnNew)
				With btnNew
					.Name = "btn" & cntTop.ToString & "_" & cntLeft.ToString
					.Text = ""
					.Width = 22
					.Height = 22
					.FlatStyle = FlatStyle.Flat
					.FlatAppearance.BorderSize = 0
					.Image = gilIcons.Images(cntPics)
					.ImageAlign = ContentAlignment.MiddleCenter
					.Top = btnColorNone.Bounds.Bottom + 5 + (cntTop * .Height)
					.Left = btnColorNone.Left + (cntLeft * .Width)
					.Tag = cntPics
					' Only the first row is summed, giving 5 × 22 = 110, which btnColorNone then
					' takes as its width to span the grid.
					If cntTop = 0 Then totWidth += .Width
				End With
				arrButtons.Add(btnNew)
				' The generated buttons share the click handler of btnColorNone.
				AddHandler btnNew.Click, AddressOf btnColorXXX_Click
				cntPics += 1
			Next
		Next
		btnColorNone.Width = totWidth
		FillMasterList("")
		Startup = False
	End Sub
	''' <summary>
	''' Reloads dctCategories, then rebuilds the list with the colour as image index and the
	''' shortcut as text; the entry matching strEntry, ignoring case, is selected, else the first
	''' item, so "" selects the first.
	''' </summary>
	Sub FillMasterList(ByVal strEntry As String)
		On Error Resume Next
		Dim strName As String
		Dim lngIndex As Integer
		Dim eKey As rdoCategoryShortcutKey
		Dim bOK As Boolean = GetCatListFromReg()
		' On a failed load or an empty list the list view is left unchanged.
		If Not bOK Or cntCatList = 0 Then
			WriteLOG("! FillMasterList/Error accessing masterlist, exiting...", False, 0)
			Exit Sub
		End If
		With lvMasterCats
			.Items.Clear()
			lngIndex = -1
			Dim li As ListViewItem
			For Each strName In dctCategories.Keys
				eKey = gobjRDO.Categories(strName).ShortcutKey
				li = New ListViewItem(strName)
				li.ImageIndex = dctCategories(strName).Color
				If eKey = rdoCategoryShortcutKey.olCategoryShortcutKeyNone Then
					li.SubItems.Add("Ohne")
				Else
					' The enum value plus one is the F-key number shown, since + binds tighter
					' than &: a value of 4 shows as "Strg+F5".
					li.SubItems.Add("Strg+F" & eKey + 1)
				End If
				.Items.Add(li)
				If strName.ToLower = strEntry.ToLower Then
					lngIndex = li.Index
				End If
			Next
			If lngIndex = -1 Then
				lngIndex = 0
			End If
			If .Items.Count > 0 Then
				.Items(lngIndex).Selected = True
				.Items(lngIndex).EnsureVisible()
			End If
		End With
	End Sub

	Private Sub lvMasterCats_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvMasterCats.SelectedIndexChanged
		On Error Resume Next
		If lvMasterCats.SelectedItems.Count = 0 Then Exit Sub
		Dim Cat As String = lvMasterCats.SelectedItems(0).Text
		Dim lngColorCode As Integer = gobjRDO.Categories(Cat).Color
		' No colour is shown as the "Keine" button, whose Tag is "0".
		If lngColorCode = rdoCategoryColor.olCategoryColorNone Then lngColorCode = 0
		For Each btn As Button In arrButtons
			' Every button is reset, so exactly the buttons whose Tag matches stay orange.
			If btn.Tag = lngColorCode Then
				btn.BackColor = Color.Orange
			Else
				btn.BackColor = Color.Transparent
			End If
		Next
		Dim eKey As rdoCategoryShortcutKey = gobjRDO.Categories(Cat).ShortcutKey
		' Startup is forced True while the combo is set, so the shortcut handler does not write
		' the same key back; the earlier value is restored afterwards.
		Dim bStartup As Boolean = Startup
		Startup = True
		clShortcut.SelectedIndex = eKey
		DoEvents()
		Startup = bStartup
	End Sub
	''' <summary>
	''' Logs the action, the previous state of the changed category, then every current category.
	''' </summary>
	Sub ListCategories(ByVal strAction As String, ByVal oldCat As RDOCategory)
		On Error Resume Next
		WriteLOG(strAction, False, 0)
		WriteLOG("Current categorie: " & oldCat.Name & ", " & oldCat.Color.ToString & ", " & oldCat.ShortcutKey.ToString, False, 0)
		For Each Cat As RDOCategory In gobjRDO.Categories
			WriteLOG("Categorie: " & Cat.Name & ", " & Cat.Color.ToString & ", " & Cat.ShortcutKey.ToString, False, 0)
		Next
	End Sub
	''' <summary>
	''' Handles every colour button: clears all highlights, marks the clicked one, shows its Tag as
	''' the item's icon and stores it as the colour, keeping the shortcut.
	''' </summary>
	Private Sub btnColorXXX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColorNone.Click
		On Error Resume Next
		For Each btn As Button In arrButtons
			btn.BackColor = Color.Transparent
		Next
		If lvMasterCats.SelectedItems.Count = 0 Then
			Beep()
			Exit Sub
		End If
		sender.Backcolor = Color.Orange
		Dim li As ListViewItem = lvMasterCats.SelectedItems(0)
		li.ImageIndex = sender.Tag
		Dim strKey As String = li.Text
		Dim lColor As Integer = sender.Tag
		' Tag 0 belongs to the "Keine" button and is stored as no colour.
		If lColor = 0 Then lColor = rdoCategoryColor.olCategoryColorNone
		Dim eKey As rdoCategoryShortcutKey = gobjRDO.Categories.Item(strKey).ShortcutKey
		' With version 12 the category is removed and re-added with the new colour and old
		' shortcut; otherwise the colour is set to 999 and then to the target, and the name is
		' changed to "!" + name and back. DoEvents lets pending messages run between the steps.
		If GetOutlookVersion() = 12 Then
			Dim OldRDOCateg As RDOCategory = gobjRDO.Categories(strKey)
			gobjRDO.Categories.Remove(strKey)
			DoEvents()
			gobjRDO.Categories.Add(strKey, lColor, eKey)
			DoEvents()
			If DoProto Then ListCategories("New color", OldRDOCateg)
			OldRDOCateg = Nothing
		Else
			gobjRDO.Categories.Item(strKey).Color = 999
			DoEvents()
			gobjRDO.Categories.Item(strKey).Color = lColor
			DoEvents()
			gobjRDO.Categories.Item(strKey).Name = "!" & strKey
			gobjRDO.Categories.Item("!" & strKey).Name = strKey
			DoEvents()
		End If
	End Sub
	Private Sub clShortcut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clShortcut.SelectedIndexChanged
		' Nothing is written while Startup is set or nothing is selected.
		If Startup Or lvMasterCats.SelectedItems.Count = 0 Then Exit Sub
		Dim li As ListViewItem = lvMasterCats.SelectedItems(0)
		Dim strKey As String = li.Text
		Dim lColor As Integer = gobjRDO.Categories.Item(strKey).Color
		Dim eOldKey As rdoCategoryShortcutKey = gobjRDO.Categories.Item(strKey).ShortcutKey
		Dim eNewKey As rdoCategoryShortcutKey = clShortcut.SelectedIndex
		Dim strShort As String = IIf(eNewKey = rdoCategoryShortcutKey.olCategoryShortcutKeyNone, "Ohne", "Strg+F" & eNewKey + 1)
		' "Ohne" skips the duplicate check, so many categories may share no shortcut.
		If strShort <> "Ohne" Then
			For Each Cat As RDOCategory In gobjRDO.Categories
				If Cat.ShortcutKey = eNewKey And Cat.Name <> strKey Then
					Dim bStartup As Boolean = Startup
					Startup = True
					MsgBoxError("Das Tastaturkürzel '" & strShort & "' wird bereits für die Kategorie '" & Cat.Name & "' verwendet!", "", "", False)
					' Resetting the combo under Startup keeps this handler from running again for
					' the reset.
					clShortcut.SelectedIndex = eOldKey
					Startup = bStartup
					Exit Sub
				End If
			Next
		End If
		li.SubItems(1).Text = strShort
		If GetOutlookVersion() = 12 Then
			Dim OldRDOCateg As RDOCategory = gobjRDO.Categories(strKey)
			gobjRDO.Categories.Remove(strKey)
			DoEvents()
			gobjRDO.Categories.Add(strKey, lColor, eNewKey)
			DoEvents()
			If DoProto Then ListCategories("New shortcut", OldRDOCateg)
			OldRDOCateg = Nothing
		Else
			' The key is first set to a value other than the old one, Ctrl+F12 when the old key is
			' -1 and none otherwise, then to the new key, followed by the same rename there and
			' back.
			If eOldKey = -1 Then
				gobjRDO.Categories.Item(strKey).ShortcutKey = rdoCategoryShortcutKey.olCategoryShortcutKeyCtrlF12
			Else
				gobjRDO.Categories.Item(strKey).ShortcutKey = rdoCategoryShortcutKey.olCategoryShortcutKeyNone
			End If
			DoEvents()
			gobjRDO.Categories.Item(strKey).ShortcutKey = eNewKey
			DoEvents()
			gobjRDO.Categories.Item(strKey).Name = "!" & strKey
			gobjRDO.Categories.Item("!" & strKey).Name = strKey
			DoEvents()
		End If
	End Sub

	Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
		On Error Resume Next
		Dim NewCat As String = InpBoxEx("Bitte den Namen für die neue Kategorie eingeben:", "Neue Kategorie", "<Neue Kategorie>", eIcons.vbQuestion, "Anlegen", "", False, "", False, False)
		' An empty answer or one still starting with "<", as the default text does, cancels.
		If NewCat = "" OrElse NewCat.StartsWith("<") Then Exit Sub
		If dctCategories.ContainsKey(NewCat) Then
			MsgBoxError("Eine Kategorie '" & NewCat & "' ist bereits vorhanden!", "", "", False)
			Exit Sub
		End If
		' New categories get colour 1 and no shortcut; the list is then rebuilt and the new entry
		' selected.
		gobjRDO.Categories.Add(NewCat, 1)
		DoEvents()
		ListCategories("New categorie", gobjRDO.Categories(NewCat))
		FillMasterList(NewCat)
	End Sub

	Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
		On Error Resume Next
		If lvMasterCats.SelectedItems.Count = 0 Then
			Beep()
			Exit Sub
		End If

		Dim Cat As String = lvMasterCats.SelectedItems(0).Text
		Dim lngIndex As Integer = lvMasterCats.SelectedIndices(0)
		If Not MsgBoxJN("Kategorie '" & Cat & "' wirklich löschen?", eIcons.vbExclamation, "Bitte beachten Sie, dass nur die Kategorie in der Kategorienliste gelöscht wird, sie bleibt jedoch den Elementen, denen sie bisher zugeordnet war, auch weiterhin zugeordnet!") Then Exit Sub

		' The object is kept before removal so its last state can be logged.
		Dim OldRDOCateg As RDOCategory = gobjRDO.Categories(Cat)
		gobjRDO.Categories.Remove(Cat)
		DoEvents()
		ListCategories("Categorie deleted", OldRDOCateg)
		With lvMasterCats
			' Only the list item is removed; dctCategories keeps the name until the next reload.
			.Items.RemoveAt(lngIndex)
			If .Items.Count > 0 Then
				.Items(0).Selected = True
				.Items(0).EnsureVisible()
			End If
		End With
	End Sub

	Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
		On Error Resume Next
		If lvMasterCats.SelectedItems.Count = 0 Then
			Beep()
			Exit Sub
		End If

		Dim OldCat As String = lvMasterCats.SelectedItems(0).Text
		Dim NewCat As String = InpBoxEx("Bitte den neuen Namen für Kategorie '" & OldCat & "' eingeben:", "Kategorie umbenennen", OldCat, eIcons.vbQuestion, "Umbenennen", "Bitte beachten Sie, dass nur der Name der Kategorie umbenannt wird, sie bleibt jedoch den Elementen, denen sie bisher zugeordnet war, unter dem alten Namen weiterhin zugeordnet!", False, "", False, False)
		' Renaming to the same name, ignoring case, does nothing.
		If NewCat = "" OrElse NewCat.ToLower = OldCat.ToLower Then Exit Sub
		' The names are read anew, so earlier renames and deletes count.
		GetCatListFromReg()
		If dctCategories.ContainsKey(NewCat) Then
			MsgBoxError("Eine Kategorie '" & NewCat & "' ist bereits vorhanden!", "", "", False)
			Exit Sub
		End If
		' The list text is changed before the category itself, so both show the new name.
		lvMasterCats.SelectedItems(0).Text = NewCat
		Dim OldRDOCateg As RDOCategory = gobjRDO.Categories(OldCat)
		gobjRDO.Categories(OldCat).Name = NewCat
		DoEvents()
		ListCategories("Categorie renamed", OldRDOCateg)
	End Sub
End Class
