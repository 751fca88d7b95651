' Stand-in for Add-in Express (AddinExpress.MSO): not the real library, only the add-in module
' base class with its events and properties and the ribbon controls with OnClick. Nothing is
' registered and no Office ribbon is built: the host (stubs/Host) raises the events through the
' Raise… methods and the controls' PerformClick.

Namespace AddinExpress.MSO

    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
    End Interface

    Public Enum ADXHostBitness
        Bit32
        Bit64
    End Enum

    Public Enum ADXOfficeHostApp
        Outlook = 4
    End Enum

    Public Enum ADXRibbons
        OutlookExplorer = 16777216
    End Enum

    Public Enum ADXRibbonXControlSize
        RibbonXControlSizeRegular
        RibbonXControlSizeLarge
    End Enum

    Public Class ADXRibbonBeforeLoadEventArgs
        Inherits EventArgs
        Public Property Xml As String
    End Class

    Public Class ADXAddinModule
        Inherits System.ComponentModel.Component

        Public Shared CurrentInstance As ADXAddinModule
        ''' <summary>The host's Application object, set by the host before it raises AddinInitialize.</summary>
        Public Property HostApplication As Object
        Public Property AddinName As String
        Public Property [Namespace] As String
        Public Property SupportedApps As ADXOfficeHostApp

        Public Event AddinInitialize As EventHandler
        Public Event AddinStartupComplete As EventHandler
        Public Event AddinBeginShutdown As EventHandler
        Public Event OnRibbonBeforeLoad(sender As Object, e As ADXRibbonBeforeLoadEventArgs)
        Public Event OnRibbonLoaded(sender As Object, ribbon As IRibbonUI)

        Public Sub New()
            CurrentInstance = Me
        End Sub

        Public Overridable Function GetContainer() As System.ComponentModel.IContainer
            Return Nothing
        End Function

        Public Overridable Sub UninstallControls()
        End Sub

        ''' <summary>
        ''' This stub's body is empty, so nothing is registered. In Add-in Express, ADXRegister
        ''' registers the add-in with the Office host applications.
        ''' </summary>
        Public Shared Sub ADXRegister(t As Type)
        End Sub

        ''' <summary>
        ''' This stub's body is empty, so nothing is removed. In Add-in Express, ADXUnregister
        ''' removes the add-in's registration from the Office host applications.
        ''' </summary>
        Public Shared Sub ADXUnregister(t As Type)
        End Sub

        ''' <summary>The ProgId attribute of the module's class.</summary>
        Public Function GetProgID() As String
            Return CType(Attribute.GetCustomAttribute(Me.GetType(), GetType(System.Runtime.InteropServices.ProgIdAttribute)), System.Runtime.InteropServices.ProgIdAttribute).Value
        End Function

        Public ReadOnly Property HostBitness As ADXHostBitness
            Get
                Return If(Environment.Is64BitProcess, ADXHostBitness.Bit64, ADXHostBitness.Bit32)
            End Get
        End Property

        Public ReadOnly Property HostMajorVersion As Integer
            Get
                Return Val(HostApplication.Version)
            End Get
        End Property

        ''' <summary>The ribbon controls in the module's container.</summary>
        Public Function RibbonControls() As List(Of ADXRibbonControl)
            Return GetContainer().Components.OfType(Of ADXRibbonControl)().ToList()
        End Function

        Public Sub RaiseAddinInitialize()
            RaiseEvent AddinInitialize(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseAddinStartupComplete()
            RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseAddinBeginShutdown()
            RaiseEvent AddinBeginShutdown(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Raises OnRibbonBeforeLoad with a ribbon XML of the module's tabs; returns the XML as the handlers left it.</summary>
        Public Function RaiseOnRibbonBeforeLoad() As String
            Dim e As New ADXRibbonBeforeLoadEventArgs With {.Xml = "<customUI><ribbon><tabs>" & String.Concat(RibbonControls().OfType(Of ADXRibbonTab)().Select(Function(t) t.ToXml())) & "</tabs></ribbon></customUI>"}
            RaiseEvent OnRibbonBeforeLoad(Me, e)
            Return e.Xml
        End Function

        Public Sub RaiseOnRibbonLoaded()
            RaiseEvent OnRibbonLoaded(Me, New RibbonUI)
        End Sub

        Private Class RibbonUI
            Implements IRibbonUI
        End Class
    End Class

    ''' <summary>Base of the ribbon controls; New(container) puts the control into the container.</summary>
    Public Class ADXRibbonControl
        Inherits System.ComponentModel.Component
        Implements IRibbonControl

        Private ReadOnly XmlTag As String
        Public Property Caption As String
        Public Property Id As String
        Public Property ScreenTip As String
        Public Property Ribbons As ADXRibbons
        Public Property [Shared] As Boolean
        Public Property ImageTransparentColor As System.Drawing.Color
        Public Property Glyph As System.Drawing.Image
        Public Property Size As ADXRibbonXControlSize
        Public ReadOnly Property Controls As New List(Of ADXRibbonControl)

        Public Event OnClick(sender As Object, control As IRibbonControl, pressed As Boolean)

        Protected Sub New(container As System.ComponentModel.IContainer, xmlTag As String)
            container.Add(Me)
            Me.XmlTag = xmlTag
        End Sub

        Public Sub PerformClick()
            RaiseEvent OnClick(Me, Me, False)
        End Sub

        Public Function ToXml() As String
            Return "<" & XmlTag & " id=""" & Id & """ label=""" & System.Security.SecurityElement.Escape(Caption) & """>" & String.Concat(Controls.Select(Function(c) c.ToXml())) & "</" & XmlTag & ">"
        End Function
    End Class

    Public Class ADXRibbonTab
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "tab")
        End Sub
    End Class

    Public Class ADXRibbonGroup
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "group")
        End Sub
    End Class

    Public Class ADXRibbonSplitButton
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "splitButton")
        End Sub
    End Class

    Public Class ADXRibbonMenu
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "menu")
        End Sub
    End Class

    Public Class ADXRibbonButton
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "button")
        End Sub
    End Class

    Public Class ADXRibbonMenuSeparator
        Inherits ADXRibbonControl
        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container, "menuSeparator")
        End Sub
    End Class

End Namespace
