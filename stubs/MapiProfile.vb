' Stand-in for a MAPI profile (the mail profile that Outlook and Redemption share): not a real
' one, an in-memory profile of stores, folders, items, categories and accounts. An Outlook stand-in
' opens a fresh one (Application.Session.MAPIOBJECT); RDOSession.MAPIOBJECT = profile attaches a
' session to it; RDOSession.Logon() opens a fresh one of its own.

Namespace Stubs

    Public Class MapiProfile
        Public ReadOnly Property Stores As New Redemption.RDOStores
        Public ReadOnly Property Categories As New Redemption.RDOCategories
        Public ReadOnly Property Accounts As New Redemption.RDOAccounts
        Public Property CurrentUser As New Redemption.RDOAddressEntry With {.Name = Environment.UserName, .SMTPAddress = ""}
        Public Property Offline As Boolean
        ''' <summary>The Outlook that opened the profile, if any.</summary>
        Public Property Outlook As Microsoft.Office.Interop.Outlook.Application

        ''' <summary>A default profile: the store "Persönliche Ordner" and the six colour categories of a German Outlook.</summary>
        Public Sub New()
            AddStore("Persönliche Ordner", Redemption.TxStoreKind.skPst)
            ' The names a German Outlook gives them, with their colours
            Dim names() As String = {"Rote", "Orange", "Gelbe", "Grüne", "Blaue", "Lila"}
            Dim colours() As String = {"Red", "Orange", "Yellow", "Green", "Blue", "Purple"}
            For i As Integer = 0 To names.Length - 1
                Categories.Add(names(i) & " Kategorie", [Enum].Parse(GetType(Redemption.rdoCategoryColor), "olCategoryColor" & colours(i)))
            Next
        End Sub

        ''' <summary>
        ''' Adds a store with its IPM root "\\name" and search root; every kind but public folders
        ''' gets Outlook's default folders (in the order of rdoDefaultFolders).
        ''' </summary>
        Public Function AddStore(name As String, kind As Redemption.TxStoreKind) As Redemption.RDOStore2
            Dim st As New Redemption.RDOStore2 With {.Name = name, .StoreKind = kind}
            st.IPMRootFolder = New Redemption.RDOFolder2 With {.Name = name, .Store = st}
            st.SearchRootFolder = New Redemption.RDOFolder2 With {.Name = "Suchordner", .Store = st, .Parent = st.IPMRootFolder}
            If kind <> Redemption.TxStoreKind.skPublicFolders Then
                Dim names() As String = {"Posteingang", "Postausgang", "Gesendete Elemente", "Gelöschte Elemente", "Entwürfe", "Junk-E-Mail", "Kalender", "Kontakte", "Aufgaben", "Notizen", "Journal"}
                Dim types() As Integer = {0, 0, 0, 0, 0, 0, 1, 2, 3, 5, 4}
                For i As Integer = 0 To names.Length - 1
                    Dim f = st.IPMRootFolder.Folders.Add(names(i))
                    f.DefaultItemType = types(i)
                    st.DefaultFolders(i) = f
                Next
            End If
            Stores.Add(st)
            Return st
        End Function

        ''' <summary>Every folder of every store (IPM tree, then search root and its folders).</summary>
        Public Function AllFolders() As List(Of Redemption.RDOFolder2)
            Dim l As New List(Of Redemption.RDOFolder2)
            For Each st In Stores
                AddTree(st.IPMRootFolder, l)
                AddTree(st.SearchRootFolder, l)
            Next
            Return l
        End Function

        Private Sub AddTree(f As Redemption.RDOFolder2, l As List(Of Redemption.RDOFolder2))
            l.Add(f)
            For Each s In f.Folders
                AddTree(s, l)
            Next
        End Sub

        ''' <summary>
        ''' A list of the folders holding itemType (-1: all), the given one selected; OK returns the
        ''' chosen folder, Cancel Nothing.
        ''' </summary>
        Public Function PickFolder(title As String, selected As Object, itemType As Integer) As Redemption.RDOFolder2
            Using frm As New System.Windows.Forms.Form With {.Text = If(title = "", "Ordner auswählen", title), .Width = 400, .Height = 350, .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen}
                Dim lst As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .DisplayMember = "FolderPath"}
                Dim ok As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
                Dim cancel As New System.Windows.Forms.Button With {.Text = "Abbrechen", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}
                For Each f In AllFolders()
                    If itemType < 0 OrElse f.DefaultItemType = itemType Then lst.Items.Add(f)
                Next
                lst.SelectedItem = selected
                frm.Controls.AddRange({lst, ok, cancel})
                frm.AcceptButton = ok
                frm.CancelButton = cancel
                Return If(frm.ShowDialog() = System.Windows.Forms.DialogResult.OK, lst.SelectedItem, Nothing)
            End Using
        End Function
    End Class

End Namespace
