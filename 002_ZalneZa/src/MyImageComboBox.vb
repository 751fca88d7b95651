''' <summary>
''' Auswahlliste, die zu jedem Eintrag (ImageComboBoxItem) Bild und Text zeichnet; einfache
''' Einträge (z.B. Jahreszahlen) erscheinen nur als Text.
''' </summary>
Public Class MyImageComboBox
    Inherits ComboBox

    Public Sub New()
        ' OwnerDrawFixed sends every item through OnDrawItem. DropDownList keeps out typed text.
        DrawMode = DrawMode.OwnerDrawFixed
        DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        ' The index is -1 when there is no item, and then only the background and focus are drawn.
        If e.Index >= 0 And e.Index < Items.Count Then
            Dim objItem As Object = Items(e.Index)
            Dim x As Integer = e.Bounds.Left + 2
            If TypeOf objItem Is ImageComboBoxItem Then
                Dim img As Image = CType(objItem, ImageComboBoxItem).Image
                If img IsNot Nothing Then
                    Dim h As Integer = Math.Min(img.Height, e.Bounds.Height)
                    ' The image is scaled to the row height, keeping its aspect. For example, a
                    ' 32×16 image in a 13-pixel row is drawn 26×13, centred, and the text starts 2
                    ' pixels after it.
                    Dim w As Integer = img.Width * h \ img.Height
                    e.Graphics.DrawImage(img, x, e.Bounds.Top + (e.Bounds.Height - h) \ 2, w, h)
                    x += w + 2
                End If
            End If
            ' NoPrefix shows "&" literally instead of as an access key.
            TextRenderer.DrawText(e.Graphics, GetItemText(objItem), e.Font, New Rectangle(x, e.Bounds.Top, e.Bounds.Right - x, e.Bounds.Height), _
                                  e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

End Class
