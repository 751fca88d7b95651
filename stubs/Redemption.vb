' Stand-in for Redemption (RDO, namespace Redemption, with RedemptionLoader, ProfManLoader and
' OutlookUtilities): not the real library, only the members the add-in uses. Sessions work on the
' in-memory profile (Stubs.MapiProfile) that they share with the Outlook stand-in; no DLL is loaded.

Namespace Redemption

    Public Enum rdoDefaultFolders
        olFolderInbox
        olFolderOutbox
        olFolderSentMail
        olFolderDeletedItems
        olFolderDrafts
        olFolderJunk
        olFolderCalendar
        olFolderContacts
        olFolderTasks
        olFolderNotes
        olFolderJournal
    End Enum

    Public Enum rdoItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
        olTaskItem = 3
        olJournalItem = 4
        olNoteItem = 5
    End Enum

    Public Enum TxStoreKind
        skPst
        skIMAP4
        skPrimaryExchangeMailbox
        skDelegateExchangeMailbox
        skPublicFolders
    End Enum

    Public Enum rdoFolderKind
        fkGeneric
        fkSearch
    End Enum

    Public Enum rdoSearchTemplateId
        stCustom
    End Enum

    Public Enum rdoPickFolderFlags
        pffHideNewButton = 1
    End Enum

    Public Enum rdoAccountCategory
        acMail
        acAddressBook
        acStore
    End Enum

    Public Enum rdoAccountType
        atPOP3
        atIMAP
        atMAPI
        atHTTP
        atExchange
    End Enum

    Public Enum rdoCategoryColor
        olCategoryColorNone = -1
        olCategoryColorRed = 1
        olCategoryColorOrange
        olCategoryColorPeach
        olCategoryColorYellow
        olCategoryColorGreen
        olCategoryColorTeal
        olCategoryColorOlive
        olCategoryColorBlue
        olCategoryColorPurple
        olCategoryColorMaroon
        olCategoryColorLightSteel
        olCategoryColorSteel
        olCategoryColorLightGray
        olCategoryColorGray
        olCategoryColorBlack
        olCategoryColorLightRed
        olCategoryColorLightOrange
        olCategoryColorLightPeach
        olCategoryColorLightYellow
        olCategoryColorLightGreen
        olCategoryColorLightTeal
        olCategoryColorLightOlive
        olCategoryColorLightBlue
        olCategoryColorLightPurple
        olCategoryColorLightMaroon
    End Enum

    Public Enum rdoCategoryShortcutKey
        olCategoryShortcutKeyNone = 0
        olCategoryShortcutKeyCtrlF2
        olCategoryShortcutKeyCtrlF3
        olCategoryShortcutKeyCtrlF4
        olCategoryShortcutKeyCtrlF5
        olCategoryShortcutKeyCtrlF6
        olCategoryShortcutKeyCtrlF7
        olCategoryShortcutKeyCtrlF8
        olCategoryShortcutKeyCtrlF9
        olCategoryShortcutKeyCtrlF10
        olCategoryShortcutKeyCtrlF11
        olCategoryShortcutKeyCtrlF12
    End Enum

    Public Module RedemptionLoader
        Public Property DllLocation32Bit As String
        Public Property DllLocation64Bit As String

        ''' <summary>
        ''' Neither loader reads its DllLocation32Bit or DllLocation64Bit here: the session is
        ''' created directly, while the real RedemptionLoader loads the Redemption DLL from those
        ''' paths.
        ''' </summary>
        Public Function new_RDOSession() As RDOSession
            Return New RDOSession
        End Function

        Public Function new_MAPIUtils() As MAPIUtils
            Return New MAPIUtils
        End Function
    End Module

    Public Module ProfManLoader
        Public Property DllLocation32Bit As String
        Public Property DllLocation64Bit As String
    End Module

    Public Module OutlookUtilities
        ''' <summary>A new session logged on to a fresh default profile; the arguments are not used.</summary>
        Public Function LogOnSession(ParamArray args() As Object) As RDOSession
            Dim s As New RDOSession
            s.Logon()
            Return s
        End Function

        Public Sub LogOffSession(session As RDOSession)
            session.Logoff()
        End Sub
    End Module

    Public Class MAPIUtils
    End Class

    Public Class RDOSession
        ''' <summary>The profile the session is logged on to (Nothing when logged off).</summary>
        Public Property MAPIOBJECT As Object

        Public ReadOnly Property Profile As Global.Stubs.MapiProfile
            Get
                Return MAPIOBJECT
            End Get
        End Property

        Public ReadOnly Property LoggedOn As Boolean
            Get
                Return MAPIOBJECT IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Logon does not open an existing MAPI profile. It replaces MAPIOBJECT with a new
        ''' in-memory MapiProfile, so anything held only in the previous profile is no longer
        ''' reachable through this session.
        ''' </summary>
        Public Sub Logon()
            MAPIOBJECT = New Global.Stubs.MapiProfile
        End Sub

        Public Sub Logoff()
            MAPIOBJECT = Nothing
        End Sub

        Public ReadOnly Property Stores As RDOStores
            Get
                Return Profile.Stores
            End Get
        End Property

        Public ReadOnly Property Categories As RDOCategories
            Get
                Return Profile.Categories
            End Get
        End Property

        Public ReadOnly Property Accounts As RDOAccounts
            Get
                Return Profile.Accounts
            End Get
        End Property

        Public ReadOnly Property CurrentUser As RDOAddressEntry
            Get
                Return Profile.CurrentUser
            End Get
        End Property

        Public Property Offline As Boolean
            Get
                Return Profile.Offline
            End Get
            Set(value As Boolean)
                Profile.Offline = value
            End Set
        End Property

        ''' <summary>The version of the Outlook whose profile this is, else "16.0.0.0".</summary>
        Public ReadOnly Property OutlookVersion As String
            Get
                Return If(Profile.Outlook Is Nothing, "16.0.0.0", Profile.Outlook.Version)
            End Get
        End Property

        Public Function CompareEntryIDs(id1 As String, id2 As String) As Boolean
            ' The stub compares plain string equality, while the real session asks the MAPI
            ' provider. There, two differently formatted entry IDs of one object can compare
            ' equal; here they do not.
            Return id1 = id2
        End Function

        Public Function GetDefaultFolder(kind As rdoDefaultFolders) As RDOFolder2
            Return Stores.DefaultStore.GetDefaultFolder(kind)
        End Function

        ''' <summary>"\\Store\Folder\Sub" (case-insensitive); Nothing when there is no such folder.</summary>
        Public Function GetFolderFromPath(path As String) As RDOFolder2
            Return Profile.AllFolders().Find(Function(f) LCase(f.FolderPath) = LCase(path))
        End Function

        Public Function GetFolderFromID(id As String, Optional storeId As Object = Nothing) As RDOFolder2
            Return Profile.AllFolders().Find(Function(f) f.EntryID = id)
        End Function

        Public Function GetMessageFromID(id As String, Optional storeId As Object = Nothing) As RDOMail
            For Each f In Profile.AllFolders()
                Dim m = f.Items.Find(Function(i) i.EntryID = id)
                If m IsNot Nothing Then Return m
            Next
            Return Nothing
        End Function

        ''' <summary>Outlook's folders and items are the RDO objects themselves.</summary>
        Public Function GetRDOObjectFromOutlookObject(obj As Object) As Object
            ' The stub returns the argument itself instead of a separate RDO object built from the
            ' Outlook object's MAPIOBJECT. This only works because the Outlook folder and item
            ' classes are the bases of the RDO ones.
            Return obj
        End Function

        Public Function PickFolder(folder As Object, title As String, parentWindow As Object, flags As rdoPickFolderFlags, itemType As rdoItemType) As RDOFolder2
            ' No dialog is shown, and parentWindow and flags are ignored; the chosen folder comes
            ' from the profile's PickFolder.
            Return Profile.PickFolder(title, folder, itemType)
        End Function
    End Class

    Public Class RDOStores
        Inherits List(Of RDOStore2)

        Public ReadOnly Property DefaultStore As RDOStore2
            Get
                Return Me(0)
            End Get
        End Property
    End Class

    Public Class RDOStore
        Public Property Name As String
        Public Property StoreKind As TxStoreKind
        Public Property EntryID As String = Guid.NewGuid().ToString("N")
        Public Property IPMRootFolder As RDOFolder2
        Public Property SearchRootFolder As RDOFolder2
        Public ReadOnly Property DefaultFolders As New Dictionary(Of rdoDefaultFolders, RDOFolder2)

        ''' <summary>Throws when the store has no such default folder.</summary>
        Public Function GetDefaultFolder(kind As rdoDefaultFolders) As RDOFolder2
            Return DefaultFolders(kind)
        End Function
    End Class

    Public Class RDOStore2
        Inherits RDOStore
    End Class

    Public Class RDOFolder
        Inherits Global.Microsoft.Office.Interop.Outlook.MAPIFolder
        Public Property Name As String
        Public Property Store As RDOStore2
        Public Property Parent As RDOFolder2
        Public Property EntryID As String = Guid.NewGuid().ToString("N")
        Public Property DefaultItemType As Integer
        Public Property FolderKind As rdoFolderKind
        Public ReadOnly Property Items As New RDOItems(Me)
        Public ReadOnly Property Folders As New RDOFolders(Me)

        Public ReadOnly Property StoreID As String
            Get
                Return Store.EntryID
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                Return If(Parent Is Nothing, "\\" & Store.Name, Parent.FolderPath & "\" & Name)
            End Get
        End Property

        Public Sub Delete()
            Parent.Folders.Remove(Me)
        End Sub
    End Class

    Public Class RDOFolder2
        Inherits RDOFolder
    End Class

    Public Class RDOFolders
        Inherits List(Of RDOFolder2)
        Private ReadOnly Owner As RDOFolder

        Public Sub New(owner As RDOFolder)
            Me.Owner = owner
        End Sub

        ''' <summary>By name (case-insensitive) or 1-based index; Nothing when missing.</summary>
        Default Public Shadows ReadOnly Property Item(key As Object) As RDOFolder2
            Get
                If TypeOf key Is String Then Return Find(Function(f) LCase(f.Name) = LCase(key))
                Return MyBase.Item(key - 1)
            End Get
        End Property

        ''' <summary>A new subfolder, holding the same kind of items as its parent.</summary>
        Public Overloads Function Add(name As String) As RDOFolder2
            Return Added(New RDOFolder2 With {.Name = name})
        End Function

        Public Function AddSearchFolder(name As String, template As rdoSearchTemplateId) As RDOSearchFolder
            Return Added(New RDOSearchFolder With {.Name = name, .FolderKind = rdoFolderKind.fkSearch})
        End Function

        Private Function Added(f As RDOFolder2) As RDOFolder2
            f.Store = Owner.Store
            f.Parent = Owner
            f.DefaultItemType = Owner.DefaultItemType
            MyBase.Add(f)
            Return f
        End Function
    End Class

    Public Class RDOSearchFolder
        Inherits RDOFolder2
        Public Event OnSearchComplete()
        Public ReadOnly Property SearchContainers As New List(Of RDOFolder)
        Public ReadOnly Property SearchCriteria As New RDOSearchCriteria
        Public Property IsRecursiveSearch As Boolean
        Public Property IsForegroundSearch As Boolean

        ''' <summary>
        ''' Fills Items with the containers' items (and their subfolders' when recursive) that meet
        ''' every "(Property LIKE 'pattern')" of the criteria, then raises OnSearchComplete.
        ''' </summary>
        Public Sub Start()
            ' The search runs synchronously and once, whatever IsForegroundSearch says, and
            ' OnSearchComplete is raised before Start returns. A real search folder is filled by
            ' the store and kept current as items change, whereas these Items change only on the
            ' next Start.
            Items.Clear()
            Dim todo As New List(Of RDOFolder)(SearchContainers)
            Dim i As Integer = 0
            Do While i < todo.Count
                For Each m In todo(i).Items
                    If Matches(m) Then Items.Add(m)
                Next
                If IsRecursiveSearch Then todo.AddRange(todo(i).Folders)
                i += 1
            Loop
            RaiseEvent OnSearchComplete()
        End Sub

        Private Function Matches(m As RDOMail) As Boolean
            ' The stub reads only "Property LIKE 'pattern'" clauses from AsSQL. Every other
            ' condition is ignored, and OR is treated like AND, since each clause must match.
            ' Matching is case-insensitive, and % becomes *. SQL's _ is not translated, and ?, #
            ' and [ act as VB Like wildcards. A property that cannot be read, or whose value
            ' cannot be compared, makes the item fail.
            For Each c As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(SearchCriteria.AsSQL, "(\w+) LIKE '((?:[^']|'')*)'")
                Try
                    If Not LCase(CallByName(m, c.Groups(1).Value, CallType.Get)) Like LCase(c.Groups(2).Value.Replace("''", "'").Replace("%", "*")) Then Return False
                Catch ex As Exception
                    Return False
                End Try
            Next
            Return True
        End Function
    End Class

    Public Class RDOSearchCriteria
        Public Property AsSQL As String = ""
    End Class

    Public Class RDOItems
        Inherits List(Of RDOMail)
        Private ReadOnly Owner As RDOFolder

        Public Sub New(owner As RDOFolder)
            Me.Owner = owner
        End Sub

        ''' <summary>1-based.</summary>
        Default Public Shadows ReadOnly Property Item(index As Integer) As RDOMail
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property

        ''' <summary>
        ''' A new item in the folder ("IPM.Appointment…" an RDOAppointmentItem, "IPM.Contact…" an
        ''' RDOContactItem); without a class, the folder's kind of item.
        ''' </summary>
        Public Overloads Function Add(Optional messageClass As String = "") As RDOMail
            If messageClass = "" Then messageClass = If(Owner.DefaultItemType = rdoItemType.olAppointmentItem, "IPM.Appointment", If(Owner.DefaultItemType = rdoItemType.olContactItem, "IPM.Contact", "IPM.Note"))
            Dim m As RDOMail = If(messageClass.StartsWith("IPM.Appointment"), New RDOAppointmentItem, If(messageClass.StartsWith("IPM.Contact"), New RDOContactItem, New RDOMail))
            m.MessageClass = messageClass
            m.Parent = Owner
            MyBase.Add(m)
            Return m
        End Function
    End Class

    Public Class RDOMail
        Inherits Global.Microsoft.Office.Interop.Outlook.MailItem
        Public Property EntryID As String = Guid.NewGuid().ToString("N")
        Public Property Parent As RDOFolder2
        Public Property MessageClass As String
        Public Property Subject As String
        Public Property Body As String
        ''' <summary>Category names separated by ";".</summary>
        Public Property Categories As String = ""
        Public Property SenderName As String
        Public Property SenderEmailAddress As String
        Public Property Sender As RDOAddressEntry
        Public ReadOnly Property Recipients As New List(Of RDORecipient)
        Public Property Account As RDOAccount

        Public Sub Delete()
            Parent.Items.Remove(Me)
        End Sub
    End Class

    Public Class RDOAppointmentItem
        Inherits RDOMail
        Public Property Start As Date
        Public Property [End] As Date
        Public Property AllDayEvent As Boolean
        ''' <summary>2 = private.</summary>
        Public Property Sensitivity As Integer
        Public Property BusyStatus As Integer
        Public Property ReminderSet As Boolean
        Public Property Location As String
    End Class

    Public Class RDOContactItem
        Inherits RDOMail
        Public Property EMail1Address As String
    End Class

    Public Class RDOAddressEntry
        Public Property Name As String
        Public Property SMTPAddress As String
    End Class

    Public Class RDORecipient
        Public Property Name As String
        Public Property SMTPAddress As String
        Public Property Address As String
    End Class

    Public Class RDOCategories
        Inherits List(Of RDOCategory)

        ''' <summary>Nothing when there is no category of that name.</summary>
        Default Public Shadows ReadOnly Property Item(name As String) As RDOCategory
            Get
                Return Find(Function(c) c.Name = name)
            End Get
        End Property

        Public Overloads Function Add(name As String, color As rdoCategoryColor, Optional shortcutKey As rdoCategoryShortcutKey = rdoCategoryShortcutKey.olCategoryShortcutKeyNone) As RDOCategory
            If Item(name) IsNot Nothing Then Throw New ArgumentException("Die Kategorie '" & name & "' ist bereits vorhanden.")
            Dim c As New RDOCategory With {.Name = name, .Color = color, .ShortcutKey = shortcutKey}
            MyBase.Add(c)
            Return c
        End Function

        Public Overloads Sub Remove(name As String)
            MyBase.Remove(Item(name))
        End Sub
    End Class

    Public Class RDOCategory
        Public Property Name As String
        Public Property Color As rdoCategoryColor
        Public Property ShortcutKey As rdoCategoryShortcutKey
    End Class

    Public Class RDOAccounts
        Inherits List(Of RDOAccount)

        ''' <summary>By name or 1-based index.</summary>
        Default Public Shadows ReadOnly Property Item(key As Object) As RDOAccount
            Get
                If TypeOf key Is String Then Return Find(Function(a) a.Name = key)
                Return MyBase.Item(key - 1)
            End Get
        End Property

        ''' <summary>All accounts, in their order.</summary>
        Public Function GetOrder(category As rdoAccountCategory) As RDOAccountOrderList
            ' The category is ignored. The list is simply every account in insertion order,
            ' whereas Redemption returns the order configured for that category.
            Dim l As New RDOAccountOrderList
            l.AddRange(Me)
            Return l
        End Function
    End Class

    Public Class RDOAccountOrderList
        Inherits List(Of RDOAccount)
    End Class

    Public Class RDOAccount
        Public Property Name As String
        Public Property AccountType As rdoAccountType

        Public ReadOnly Property AccountTypeStr As String
            Get
                Return Mid(AccountType.ToString(), 3)
            End Get
        End Property
    End Class

    Public Class RDOPOP3Account
        Inherits RDOAccount
        Public Property UserName As String
        Public Property SMTPAddress As String
    End Class

    Public Class RDOIMAPAccount
        Inherits RDOAccount
        Public Property UserName As String
        Public Property SMTPAddress As String
    End Class

    Public Class RDOHTTPAccount
        Inherits RDOAccount
        Public Property UserName As String
        Public Property SMTPAddress As String
    End Class

    Public Class RDOMAPIAccount
        Inherits RDOAccount
        Public Property ServiceName As String
    End Class

    Public Class RDOExchangeAccount
        Inherits RDOAccount
        Public Property CurrentUser As RDOAddressEntry
    End Class

End Namespace
