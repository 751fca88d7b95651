''' <summary>
''' Hauptdialog: WinForms-Fenster, das das WPF-Steuerelement ucFFAss in einem ElementHost zeigt.
''' WPF-Typen stehen nur im Methodenrumpf von InitHost (nicht in Feldern oder Signaturen), damit
''' ein fehlendes WPF erst beim Erzeugen des Dialogs als Ausnahme gemeldet wird.
''' </summary>
Public Class frmFFAssWPF
    Inherits Form

    Private ucMain As Object = Nothing

    Public Sub New()
        Text = txtTitel
        ClientSize = New Size(900, 640)
        MinimumSize = New Size(700, 500)
        StartPosition = FormStartPosition.CenterScreen
        InitHost()
    End Sub

    Private Sub InitHost()
        Dim uc As New ucFFAss
        uc.MyForm = Me
        AddHandler uc.CloseForm, AddressOf ucFFAss_CloseForm
        AddHandler uc.DoInsert, AddressOf ucFFAss_DoInsert
        Dim host As New System.Windows.Forms.Integration.ElementHost With {.Dock = DockStyle.Fill, .Child = uc}
        Controls.Add(host)
        ucMain = uc
    End Sub

    ''' <summary>
    ''' Mit OpenOnOptionsPage = True öffnet der Dialog auf der Seite Optionen.
    ''' </summary>
    Public Sub InitDialog(ByVal OpenOnOptionsPage As Boolean)
        Dim uc As ucFFAss = ucMain
        uc.regMain.SelectedIndex = IIf(OpenOnOptionsPage, 1, 0)
    End Sub

    Private Sub ucFFAss_CloseForm()
        Close()
    End Sub

    Private Sub ucFFAss_DoInsert()
        Try
            Dim uc As ucFFAss = ucMain
            modFerienFeiertage.FerienFeiertageEintragen(CInt(uc.clYearFrom.Text), CInt(uc.clYearTo.Text))
        Catch ex As Exception
            WriteLOG("! DoInsert: " & ex.Message, False, 0)
        End Try
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
