' Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook, Microsoft.Office.Core):
' not the real library, only the members the add-in uses, over the in-memory profile
' (Stubs.MapiProfile). Outlook's folders and items are the same objects as the RDO ones
' (RDOFolder inherits MAPIFolder, RDOMail inherits MailItem).

Namespace Microsoft.Office.Interop.Outlook

    Public Interface _Application
    End Interface

    ''' <summary>A running Outlook: each New one opens a fresh default profile.</summary>
    Public Class Application
        Implements _Application
        Public Property Version As String = "16.0.0.0"
        Public ReadOnly Property Name As String = "Outlook"
        Public ReadOnly Property COMAddIns As New List(Of Microsoft.Office.Core.COMAddIn)
        Public ReadOnly Property Session As [NameSpace]
        Public Property ActiveExplorer As Explorer

        Public Sub New()
            Dim p As New Global.Stubs.MapiProfile With {.Outlook = Me}
            Session = New [NameSpace] With {.Profile = p}
            ActiveExplorer = New Explorer With {.CurrentFolder = p.Stores(0).GetDefaultFolder(Global.Redemption.rdoDefaultFolders.olFolderInbox)}
            ActiveExplorer.CommandBars.Profile = p
        End Sub

        Public Function GetNamespace(type As String) As [NameSpace]
            Return Session
        End Function

        ''' <summary>A new unsaved mail item; the template file is not read.</summary>
        Public Function CreateItemFromTemplate(path As String) As Object
            Return New Global.Redemption.RDOMail With {.MessageClass = "IPM.Note"}
        End Function
    End Class

    Public Class [NameSpace]
        Public Property Profile As Global.Stubs.MapiProfile

        Public ReadOnly Property MAPIOBJECT As Object
            Get
                Return Profile
            End Get
        End Property

        Public ReadOnly Property Offline As Boolean
            Get
                Return Profile.Offline
            End Get
        End Property

        Public Function GetFolderFromID(id As String, Optional storeId As Object = Nothing) As MAPIFolder
            Return Profile.AllFolders().Find(Function(f) f.EntryID = id)
        End Function

        Public Function PickFolder() As MAPIFolder
            Return Profile.PickFolder("Ordner auswählen", Nothing, -1)
        End Function
    End Class

    Public Class Explorer
        Public Property CurrentFolder As MAPIFolder
        Public ReadOnly Property Selection As New List(Of Object)
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars

        Public Sub RemoveFromSelection(item As Object)
            Selection.Remove(item)
        End Sub
    End Class

    ''' <summary>Base of Redemption.RDOFolder: every folder of the profile is one.</summary>
    Public Class MAPIFolder
    End Class

    ''' <summary>Base of Redemption.RDOMail: every item of the profile is one.</summary>
    Public Class MailItem
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor
        Public ReadOnly Property UserProperties As New UserProperties
        Public Property Saved As Boolean

        Public Sub Save()
            Saved = True
        End Sub
    End Class

    Public Class PropertyAccessor
        Private ReadOnly Props As New Dictionary(Of String, Object)

        Public Sub SetProperty(name As String, value As Object)
            Props(name) = value
        End Sub

        ''' <summary>Throws when the property is not set.</summary>
        Public Function GetProperty(name As String) As Object
            Return Props(name)
        End Function

        Public Sub DeleteProperty(name As String)
            Props.Remove(name)
        End Sub
    End Class

    Public Enum OlUserPropertyType
        olText = 1
    End Enum

    Public Class UserProperties
        Inherits List(Of UserProperty)

        Public Overloads Function Add(name As String, type As OlUserPropertyType, addToFolderFields As Boolean) As UserProperty
            Dim p As New UserProperty With {.Name = name, .Owner = Me}
            MyBase.Add(p)
            Return p
        End Function
    End Class

    Public Class UserProperty
        Public Property Name As String
        Public Property Value As Object
        Friend Owner As UserProperties

        Public Sub Delete()
            Owner.Remove(Me)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Core

    Public Class COMAddIn
        Public Property Description As String
        Public Property Connect As Boolean
    End Class

    Public Class CommandBars
        Friend Profile As Global.Stubs.MapiProfile

        ''' <summary>The stand-in has no command bar controls: always Nothing.</summary>
        Public Function FindControl(Optional type As Object = Nothing, Optional id As Object = Nothing, Optional tag As Object = Nothing, Optional visible As Object = Nothing) As CommandBarControl
            Return Nothing
        End Function

        ''' <summary>"ToggleOnline" switches the profile between online and offline; other commands do nothing.</summary>
        Public Sub ExecuteMso(idMso As String)
            If idMso = "ToggleOnline" Then Profile.Offline = Not Profile.Offline
        End Sub
    End Class

    Public Class CommandBarControl
        Public Sub Execute()
        End Sub
    End Class

End Namespace
