' Holds the display text, an optional image and an arbitrary tag for one combo box entry, and
' records an image width. The constructors without a tag chain to the text-and-image overload, and
' ToString returns the text, so a list showing these items displays their text.
Option Explicit On
Option Strict On
Option Infer Off


Public Class ImageComboBoxItem
    Private _text As String
    Private _image As Image
    Private _tag As Object
    Private _MaxImageWidth As Int32

    Public Overrides Function ToString() As String
        Return _text
    End Function

    ''' <summary>
    ''' With no arguments the item gets the text "New Item" and no image.
    ''' </summary>
    Public Sub New()
        Me.New("New Item", Nothing)
    End Sub
    Public Sub New(ByVal text As String)
        Me.New(text, Nothing)
    End Sub
    Public Sub New(ByVal text As String, ByVal image As Image)
        Me.Text = text
        Me.Image = image
        If image IsNot Nothing Then
            ' _MaxImageWidth is 0 on each new instance, so this stores the image's own width; a
            ' 16-pixel-wide image gives 16.
            _MaxImageWidth = Math.Max(_MaxImageWidth, image.Width)
        End If
    End Sub

    Public Sub New(ByVal text As String, ByVal image As Image, ByVal tag As Object)
        Me.Text = text
        Me.Image = image
        Me.Tag = tag
        If image IsNot Nothing Then
            _MaxImageWidth = Math.Max(_MaxImageWidth, image.Width)
        End If
    End Sub

    ''' <summary>
    ''' Filled from the constructor's image but freely overwritable; a value set here is not
    ''' compared with Image.
    ''' </summary>
    Public Property MaxImageWidth() As Int32
        Get
            Return _MaxImageWidth
        End Get
        Set(ByVal value As Int32)
            _MaxImageWidth = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal value As Object)
            _tag = value
        End Set
    End Property

End Class
