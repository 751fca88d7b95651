''' <summary>
''' Meldungs- und Eingabedialoge; alle laufen über das eine Formular frmMsgBoxEx.
''' </summary>
Public Module modMsgBoxExInpBoxEx

    ''' <summary>
    ''' Zeigt eine Meldung mit frei wählbaren Schaltflächen (Nothing = nur "OK"). Gibt die Nummer der
    ''' geklickten Schaltfläche zurück (ab 1), plus 256, wenn das Kontrollkästchen angehakt wurde.
    ''' Ein Klick auf das Info-Symbol unten links zeigt strInfo. intLeft/intTop -1 = zentriert,
    ''' intTimeout in Sekunden (0 = keiner; danach gilt die Standardschaltfläche).
    ''' </summary>
    Public Function MsgBoxEx(ByVal strPrompt As String, ByVal arrButtons() As Object, ByVal intIcon As eIcons, _
                             ByVal intDefaultButton As Integer, ByVal intCancelButton As Integer, ByVal blnShowCheckBox As Boolean, _
                             ByVal strTitle As String, ByVal strInfo As String, ByVal strCheckBox As String, _
                             ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intTimeout As Integer, ByVal objOwner As Object, _
                             ByVal blnTopMost As Boolean, ByVal blnBeep As Boolean, ByVal blnShowInTaskbar As Boolean) As Integer
        ' The form is disposed when the Using block ends, so Result and cbCheck are read before
        ' End Using. strInput is Nothing here, so the form builds no input field.
        Using frm As New frmMsgBoxEx(strPrompt, arrButtons, intIcon, intDefaultButton, intCancelButton, blnShowCheckBox, strTitle, _
                                     strInfo, strCheckBox, intLeft, intTop, intTimeout, blnTopMost, Nothing, False)
            ' This runs after the constructor, so it overrides the constructor's ShowInTaskbar =
            ' False.
            frm.ShowInTaskbar = blnShowInTaskbar
            If blnBeep Then Beep()
            ' The dialog gets an owner only if objOwner is a window handle holder, such as a Form.
            ' Nothing or any other object shows it without an owner.
            If TypeOf objOwner Is IWin32Window Then
                frm.ShowDialog(objOwner)
            Else
                frm.ShowDialog()
            End If
            ' Example: the second button is clicked with the check box ticked, giving 2 + 256 =
            ' 258. If the window is closed without a click, Result keeps the value the constructor
            ' preset. cbCheck always exists, so an unshown box adds 0.
            Return frm.Result + IIf(frm.cbCheck.Checked, 256, 0)
        End Using
    End Function

    ''' <summary>
    ''' Eingabedialog; gibt den eingegebenen Text zurück oder "" bei Abbruch.
    ''' </summary>
    Public Function InpBoxEx(ByVal strPrompt As String, ByVal strTitle As String, ByVal strDefault As String, ByVal intIcon As eIcons, _
                             ByVal strOKText As String, ByVal strInfo As String, ByVal blnPassword As Boolean, ByVal strCancelText As String, _
                             ByVal blnTopMost As Boolean, ByVal blnBeep As Boolean) As String
        ' This gives two buttons, OK as number 1 and Cancel as number 2. An empty caption falls
        ' back to the German defaults.
        Dim arrButtons() As Object = {IIf(strOKText = "", "OK", strOKText), IIf(strCancelText = "", "Abbrechen", strCancelText)}
        ' Default 1 and cancel 2 mean Enter accepts, and Escape or closing gives Result 2.
        ' strDefault & "" turns Nothing into "", so strInput is never Nothing and txtInput is
        ' always created, which the Text access below relies on.
        Using frm As New frmMsgBoxEx(strPrompt, arrButtons, intIcon, 1, 2, False, strTitle, strInfo, "", -1, -1, 0, blnTopMost, strDefault & "", blnPassword)
            If blnBeep Then Beep()
            frm.ShowDialog()
            ' Only button 1 returns the text. Cancel and an empty input both give "", so callers
            ' cannot tell them apart.
            If frm.Result = 1 Then Return frm.txtInput.Text
            Return ""
        End Using
    End Function

    Public Sub MsgBoxError(ByVal strMsg As String, ByVal strTitle As String, ByVal strInfo As String, ByVal blnTopMost As Boolean)
        ' Nothing for the buttons gives a single OK. Default and cancel both point to it, so
        ' closing the window also returns 1.
        MsgBoxEx(strMsg, Nothing, eIcons.vbCritical, 1, 1, False, strTitle, strInfo, "", -1, -1, 0, Nothing, blnTopMost, False, False)
    End Sub

    ''' <summary>
    ''' Frage mit "Ja"/"Nein"; True bei "Ja".
    ''' </summary>
    Public Function MsgBoxJN(ByVal strMsg As String, ByVal intIcon As eIcons, ByVal strInfo As String) As Boolean
        ' "Ja" is 1 and "Nein" is 2. Cancel is 2, so closing the window counts as "Nein". No check
        ' box is shown, so 256 is never added and the comparison with 1 holds.
        Return MsgBoxEx(strMsg, New Object() {"Ja", "Nein"}, intIcon, 1, 2, False, "", strInfo, "", -1, -1, 0, Nothing, False, False, False) = 1
    End Function

    Public Sub MsgBoxInfo(ByVal strMsg As String, ByVal strTitle As String, ByVal intTimeout As Integer, ByVal objOwner As Object, _
                          ByVal strInfo As String, ByVal blnTopMost As Boolean)
        ' With intTimeout > 0, the single OK button is clicked automatically when the time runs
        ' out.
        MsgBoxEx(strMsg, Nothing, eIcons.vbInformation, 1, 1, False, strTitle, strInfo, "", -1, -1, intTimeout, objOwner, blnTopMost, False, False)
    End Sub

End Module

''' <summary>
''' Das Formular hinter MsgBoxEx und InpBoxEx, im Code aufgebaut: Symbol, Text, optional
''' Eingabefeld und Kontrollkästchen, Schaltflächen rechts unten, Info-Symbol links unten.
''' </summary>
Friend Class frmMsgBoxEx
    Inherits Form

    ''' <summary>
    ''' The constructor presets this to the cancel button's number, so closing without a click
    ''' returns that number. It stays 0 when no valid cancel button is given and there is more than
    ''' one button.
    ''' </summary>
    Public Result As Integer = 0
    ''' <summary>
    ''' This is created even when not shown, so MsgBoxEx can always read Checked (then False).
    ''' </summary>
    Public cbCheck As New CheckBox
    ''' <summary>
    ''' This stays Nothing unless the constructor gets a non-Nothing strInput.
    ''' </summary>
    Public txtInput As TextBox = Nothing
    Private strInfoText As String
    ''' <summary>
    ''' WithEvents lets the Handles clause on tmrTimeout_Tick attach as soon as a timer is assigned
    ''' in the constructor.
    ''' </summary>
    Private WithEvents tmrTimeout As System.Windows.Forms.Timer = Nothing

    Public Sub New(ByVal strPrompt As String, ByVal arrButtons() As Object, ByVal intIcon As eIcons, _
                   ByVal intDefaultButton As Integer, ByVal intCancelButton As Integer, ByVal blnShowCheckBox As Boolean, _
                   ByVal strTitle As String, ByVal strInfo As String, ByVal strCheckBox As String, _
                   ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intTimeout As Integer, ByVal blnTopMost As Boolean, _
                   ByVal strInput As String, ByVal blnPassword As Boolean)

        ' x is the left edge of the text column: 12 without an icon, 56 with one (12 margin + 32
        ' icon + 12 gap).
        Dim x As Integer = 12
        Dim y As Integer
        Dim i As Integer
        Dim ico As Icon = Nothing
        Dim arrBtns As New List(Of Button)

        ' An empty title falls back to the global txtTitel.
        Text = IIf(strTitle <> "", strTitle, txtTitel)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        TopMost = blnTopMost
        strInfoText = strInfo

        ' Symbol
        Select Case intIcon
            ' Any eIcons value not listed leaves ico Nothing, so no picture is added and the text
            ' starts at x = 12.
            Case eIcons.vbCritical : ico = SystemIcons.Error
            Case eIcons.vbQuestion : ico = SystemIcons.Question
            Case eIcons.vbExclamation : ico = SystemIcons.Exclamation
            Case eIcons.vbInformation : ico = SystemIcons.Information
        End Select
        If ico IsNot Nothing Then
            Controls.Add(New PictureBox With {.Image = ico.ToBitmap, .Location = New Point(12, 12), .Size = New Size(32, 32)})
            x = 56
        End If

        ' Text
        Dim lblPrompt As New Label With {.Text = strPrompt, .Location = New Point(x, 12), .UseMnemonic = False}
        ' A width of 420 with height 0 lets the text wrap into as many lines as it needs. The
        ' trailing space and the extra 4 px keep the last word from being clipped.
        lblPrompt.Size = TextRenderer.MeasureText(strPrompt & " ", Font, New Size(420, 0), TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix) + New Size(4, 4)
        Controls.Add(lblPrompt)
        ' The next row starts below whichever is taller, the text or the 32 px icon. Example: a 20
        ' px label gives y = 12 + 32 + 12 = 56.
        y = 12 + Math.Max(lblPrompt.Height, 32) + 12
        ' The content is at least x + 260 wide, so the input field and check box keep a usable
        ' width even for short texts.
        Dim intWidth As Integer = Math.Max(lblPrompt.Right, x + 260)

        ' Eingabefeld
        If strInput IsNot Nothing Then
            txtInput = New TextBox With {.Text = strInput, .Location = New Point(x, y), .Width = intWidth - x, .UseSystemPasswordChar = blnPassword}
            Controls.Add(txtInput)
            y += txtInput.Height + 12
        End If

        ' Kontrollkästchen
        If blnShowCheckBox Then
            ' An empty strCheckBox falls back to a default "do not show again" text.
            cbCheck.Text = IIf(strCheckBox <> "", strCheckBox, "Diese Meldung nicht mehr anzeigen")
            cbCheck.Location = New Point(x, y)
            cbCheck.Size = New Size(intWidth - x, 24)
            Controls.Add(cbCheck)
            y += 24 + 12
        End If

        ' Schaltflächen
        If arrButtons Is Nothing Then arrButtons = New Object() {"OK"}
        Dim intBtnsWidth As Integer = 0
        For i = 0 To UBound(arrButtons)
            ' Tag holds the 1-based position, which Button_Click copies into Result.
            Dim btn As New Button With {.Text = CStr(arrButtons(i)), .Tag = i + 1, .Height = 26}
            ' Each button is at least 80 px wide, or the text width plus 20 px.
            btn.Width = Math.Max(80, TextRenderer.MeasureText(btn.Text, Font).Width + 20)
            AddHandler btn.Click, AddressOf Button_Click
            arrBtns.Add(btn)
            intBtnsWidth += btn.Width + 6
        Next
        ' Example: two 80 px buttons give intBtnsWidth = 172, so the width is at least 212. With x
        ' = 56, intWidth is already at least 316, and the final value is 316 + 12 = 328.
        intWidth = Math.Max(intWidth, intBtnsWidth + 40) + 12
        x = intWidth
        ' Buttons are placed from the last to the first, leftwards from the right edge. With
        ' intWidth 328 and two 80 px buttons, button 2 sits at x 242 and button 1 at x 156.
        For i = arrBtns.Count - 1 To 0 Step -1
            x -= arrBtns(i).Width + 6
            arrBtns(i).Location = New Point(x, y)
        Next
        Controls.AddRange(arrBtns.ToArray)

        ' Standard- und Abbrechen-Schaltfläche (Schließen des Fensters gilt als Abbrechen)
        If intDefaultButton >= 1 And intDefaultButton <= arrBtns.Count Then
            ' A default number outside 1..count falls back to the first button.
            AcceptButton = arrBtns(intDefaultButton - 1)
        Else
            AcceptButton = arrBtns(0)
        End If
        If intCancelButton >= 1 And intCancelButton <= arrBtns.Count Then
            ' The cancel number is preset as Result, so Escape or the close box returns it.
            CancelButton = arrBtns(intCancelButton - 1)
            Result = intCancelButton
        ElseIf arrBtns.Count = 1 Then
            ' A single button also serves as cancel, so closing returns 1.
            CancelButton = arrBtns(0)
            Result = 1
        End If
        ' With an input field, focus starts there so the user can type at once. Enter still
        ' triggers AcceptButton.
        If txtInput IsNot Nothing Then ActiveControl = txtInput Else ActiveControl = AcceptButton

        ' Info-Symbol
        If strInfo <> "" Then
            ' The 16 px info icon sits at the left of the button row, 5 px down, which centres it
            ' in the 26 px button height.
            Dim picInfo As New PictureBox With {.Image = SystemIcons.Information.ToBitmap, .SizeMode = PictureBoxSizeMode.StretchImage, _
                                                .Location = New Point(12, y + 5), .Size = New Size(16, 16), .Cursor = Cursors.Hand}
            AddHandler picInfo.Click, AddressOf picInfo_Click
            Controls.Add(picInfo)
        End If

        ' The height is the top of the button row plus the 26 px button height and a 12 px bottom
        ' margin.
        ClientSize = New Size(intWidth, y + 26 + 12)

        ' Position
        If intLeft = -1 Or intTop = -1 Then
            ' If either coordinate is -1, both are ignored and the dialog is centred.
            StartPosition = FormStartPosition.CenterScreen
        Else
            StartPosition = FormStartPosition.Manual
            Location = New Point(intLeft, intTop)
        End If

        ' The interval is in milliseconds, so seconds are multiplied by 1000. The timer is created
        ' here but only started in OnShown.
        If intTimeout > 0 Then tmrTimeout = New System.Windows.Forms.Timer With {.Interval = intTimeout * 1000}

    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Starting here means the countdown begins once the dialog is visible, not while it is
        ' being built.
        If tmrTimeout IsNot Nothing Then tmrTimeout.Start()
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag is read late-bound from the clicked button and holds its 1-based number.
        Result = sender.Tag
        ' Setting DialogResult ends the modal ShowDialog loop, and Close closes the form as well.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub picInfo_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The info text opens in a nested dialog owned by this form, with the same title and
        ' TopMost. strInfo is "" there, so that dialog has no info icon of its own.
        MsgBoxEx(strInfoText, Nothing, eIcons.vbInformation, 1, 1, False, Text, "", "", -1, -1, 0, Me, TopMost, False, False)
    End Sub

    Private Sub tmrTimeout_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrTimeout.Tick
        ' The timer is stopped first so the automatic click happens only once.
        tmrTimeout.Stop()
        ' This clicks the default button, so Button_Click stores its number as Result, just as a
        ' user click would.
        AcceptButton.PerformClick()
    End Sub

End Class
