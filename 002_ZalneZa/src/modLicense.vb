''' <summary>
''' Lizenzstatus des Add-Ins. Es gibt keine gültige Lizenz: das Add-In läuft immer als
''' kostenlose Version mit ihren Einschränkungen (ein Kalender, keine Exchange-Datenspeicher,
''' keine öffentlichen Ordner).
''' </summary>
Public Module modLicense

    Public GratisVers As Boolean = True
    Private LICChecked As Boolean = False

    ''' <summary>
    ''' Läuft beim Start im Hintergrund: sucht die Lizenzdatei; das Ergebnis ist immer die kostenlose Version.
    ''' </summary>
    Public Sub InitLICChecker()
        On Error Resume Next
        If IO.File.Exists(AppDataPath() & LICFile) Then
            WriteLOG("LIC: " & LICFile & " gefunden, keine gültige Lizenz - kostenlose Version", False, 0)
        Else
            WriteLOG("LIC: keine Lizenzdatei - kostenlose Version", False, 0)
        End If
        GratisVers = True
        LICChecked = True
    End Sub

    ''' <summary>
    ''' Gibt True nur bei gültiger Lizenz zurück, also immer False; GratisVers bleibt True.
    ''' </summary>
    Public Function CheckLicenses() As Boolean
        If Not LICChecked Then InitLICChecker()
        GratisVers = True
        Return False
    End Function

    Public Sub ResetLICChecker()
        LICChecked = False
    End Sub

    Public Sub ShowLICDialog(ByVal objOwner As Object, ByVal blnTopMost As Boolean)
        MsgBoxInfo("Sie verwenden die kostenlose Version des " & txtProgName & "." & vbCrLf & vbCrLf & _
                   "Einschränkungen der kostenlosen Version:" & vbCrLf & _
                   "- nur ein Kalender je Eintragung" & vbCrLf & _
                   "- keine Exchange-Datenspeicher" & vbCrLf & _
                   "- keine öffentlichen Ordner", "", 0, objOwner, "", blnTopMost)
    End Sub

    ''' <summary>
    ''' Meldet, dass eine Funktion nur in der Pro-Version zur Verfügung steht.
    ''' </summary>
    Public Sub InfoProVersion(ByVal strMsg As String, ByVal blnTopMost As Boolean, ByVal strTitle As String)
        MsgBoxInfo(IIf(strMsg <> "", strMsg & vbCrLf & vbCrLf, "") & _
                   "Diese Funktion steht nur in der Pro-Version zur Verfügung.", strTitle, 0, Nothing, "", blnTopMost)
    End Sub

End Module
