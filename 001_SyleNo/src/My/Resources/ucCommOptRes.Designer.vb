Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class ucCommOptRes

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyleNo.ucCommOptRes", GetType(ucCommOptRes).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property AddInsTT() As String
            Get
                Return ResourceManager.GetString("AddInsTT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HintLanguageChanged() As String
            Get
                Return ResourceManager.GetString("HintLanguageChanged", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LOGClipBoardTT() As String
            Get
                Return ResourceManager.GetString("LOGClipBoardTT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LOGDeleteTT() As String
            Get
                Return ResourceManager.GetString("LOGDeleteTT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LOGExplorerTT() As String
            Get
                Return ResourceManager.GetString("LOGExplorerTT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LOGNotepadTT() As String
            Get
                Return ResourceManager.GetString("LOGNotepadTT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property txtErrorHandling() As String
            Get
                Return ResourceManager.GetString("txtErrorHandling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property txtWriteToProto() As String
            Get
                Return ResourceManager.GetString("txtWriteToProto", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
