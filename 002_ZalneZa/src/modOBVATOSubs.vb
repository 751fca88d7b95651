''' <summary>
''' Globale Variablen und allgemeine Hilfsroutinen (Protokoll, Dateien, Texte, Info/Hilfe).
''' </summary>
Public Module modOBVATOSubs

    Public Enum eIcons
        vbCritical = 16
        vbQuestion = 32
        vbExclamation = 48
        vbInformation = 64
    End Enum

    Public Enum SprachCode
        Deutsch = 0
        English = 1
    End Enum

    ''' <summary>
    ''' Wird schon im Konstruktor des AddinModule gelesen, daher hier direkt aus der Registry belegt.
    ''' </summary>
    Public LangCode As String = GetSetting("DranoNia", "OlFeiertage", "LangCode", "de-DE")
    Public gobjApplication As Object
    Public gobjAssy As System.Reflection.Assembly
    Public gstrProgID As String = ""
    Public gstrOffBitness As String = ""
    Public CurrLang As Integer = SprachCode.Deutsch
    Public DoProto As Boolean = False
    Public DoSounds As Boolean = True

    Private LOGLock As New Object

    ''' <summary>
    ''' Datenordner des Add-Ins, wird bei Bedarf angelegt; endet immer mit einem Trennzeichen.
    ''' </summary>
    Public Function AppDataPath() As String
        Dim strPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DranoNia", "OlFeiertage")
        If Not IO.Directory.Exists(strPath) Then IO.Directory.CreateDirectory(strPath)
        Return strPath & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Hängt eine Zeile mit Zeitstempel an das Protokoll an; "^" schließt das Protokoll ab.
    ''' </summary>
    Public Sub WriteLOG(ByVal strMsg As String, ByVal blnImportant As Boolean, ByVal intIndent As Integer)
        Try
            If strMsg = "^" Then strMsg = "--- Ende des Protokolls ---"
            Dim strLine As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Space(intIndent) & strMsg
            If blnImportant Then Debug.WriteLine(strLine)
            SyncLock LOGLock
                IO.File.AppendAllText(AppDataPath() & LOGFile, strLine & vbCrLf)
            End SyncLock
        Catch ex As Exception
            Debug.WriteLine("WriteLOG: " & ex.Message)
        End Try
    End Sub

    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sucht unter den offenen Fenstern des Add-Ins das mit diesem Titel (oder, mit blnPartial,
    ''' das den Titel enthält); sonst IntPtr.Zero.
    ''' </summary>
    Public Function FindWindowByTitle(ByVal strCaption As String, ByVal blnPartial As Boolean) As IntPtr
        On Error Resume Next
        For Each frm As Form In System.Windows.Forms.Application.OpenForms
            If frm.Text = strCaption OrElse (blnPartial AndAlso frm.Text.Contains(strCaption)) Then Return frm.Handle
        Next
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Setzt Titel, Programmname und Menütext in der aktuellen Sprache sowie den Namen der Hilfedatei.
    ''' </summary>
    Public Sub GetTitleText()
        If CurrLang = SprachCode.Deutsch Then
            txtTitel = txtTitel_0
            txtProgName = txtProgName_0
            txtCmdBar = txtCmdBar_0
        Else
            txtTitel = txtTitel_1
            txtProgName = txtProgName_1
            txtCmdBar = txtCmdBar_1
        End If
        DOCFile = "Hilfe.htm"
    End Sub

    Public Sub InitGlobalResources()
        DoSounds = (GetSetting("DranoNia", "OlFeiertage", "DoSounds", "1") = "1")
    End Sub

    ''' <summary>
    ''' Zeigt Programmname, Version, Edition und die Outlook-Version an.
    ''' </summary>
    Public Sub ShowInfo(ByVal strTitle As String, ByVal strAddInfo As String)
        On Error Resume Next
        Dim strMsg As String = txtProgName & " " & txtVers & vbCrLf & _
                               IIf(GratisVers, "Kostenlose Version", "Pro-Version") & vbCrLf & vbCrLf & _
                               "Outlook " & GetOutlookVersion() & gstrOffBitness
        If strAddInfo <> "" Then strMsg &= vbCrLf & vbCrLf & strAddInfo
        MsgBoxInfo(strMsg, strTitle, 0, Nothing, "", False)
    End Sub

    ''' <summary>
    ''' Öffnet die Hilfedatei, die neben dem Add-In liegt.
    ''' </summary>
    Public Sub ShowHelp()
        On Error Resume Next
        If DOCFile = "" Then GetTitleText()
        Dim strDoc As String = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), DOCFile)
        If IO.File.Exists(strDoc) Then
            runURL(strDoc, ProcessWindowStyle.Normal, False)
        Else
            MsgBoxError("Die Hilfedatei '" & strDoc & "' wurde nicht gefunden!", "", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Einheitliche Fenstereinstellungen: immer im Vordergrund, Symbol (Nothing = unverändert), Symbol ausblenden.
    ''' </summary>
    Public Sub SetFormOptics(ByVal frm As Form, ByVal blnTopMost As Boolean, ByVal objIcon As Icon, ByVal blnHideIcon As Boolean)
        On Error Resume Next
        frm.TopMost = blnTopMost
        If objIcon IsNot Nothing Then frm.Icon = objIcon
        If blnHideIcon Then frm.ShowIcon = False
    End Sub

    Public Function GetApplicationName() As String
        Return gstrAppName
    End Function

    ''' <summary>
    ''' Liest eine Textdatei; bei einem Fehler wird strDefault zurückgegeben.
    ''' </summary>
    Public Function LoadTextFile(ByVal strFile As String, ByVal strDefault As String, ByVal enc As System.Text.Encoding) As String
        Try
            Return IO.File.ReadAllText(strFile, enc)
        Catch ex As Exception
            WriteLOG("! LoadTextFile " & strFile & ": " & ex.Message, False, 0)
            Return strDefault
        End Try
    End Function

    Public Sub SaveTextFile(ByVal strText As String, ByVal strFile As String, ByVal enc As System.Text.Encoding)
        Try
            IO.File.WriteAllText(strFile, strText, enc)
        Catch ex As Exception
            WriteLOG("! SaveTextFile " & strFile & ": " & ex.Message, False, 0)
        End Try
    End Sub

    Public Function StrToBase64(ByVal strText As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(strText & ""))
    End Function

    Public Function StrFromBase64(ByVal strBase64 As String) As String
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(strBase64 & ""))
    End Function

    ''' <summary>
    ''' Öffnet Datei, Ordner oder Adresse mit dem zugehörigen Programm; blnWait wartet auf dessen Ende.
    ''' </summary>
    Public Function runURL(ByVal strTarget As String, ByVal WindowStyle As ProcessWindowStyle, ByVal blnWait As Boolean) As Boolean
        Try
            Dim psi As New ProcessStartInfo(strTarget)
            psi.UseShellExecute = True
            psi.WindowStyle = WindowStyle
            Dim p As Process = Process.Start(psi)
            If blnWait And p IsNot Nothing Then p.WaitForExit()
            Return True
        Catch ex As Exception
            WriteLOG("! runURL " & strTarget & ": " & ex.Message, False, 0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sortiert arrStrings(Low) bis arrStrings(High) alphabetisch (ohne Groß-/Kleinschreibung) im Array selbst.
    ''' </summary>
    Public Function QuickSortStrings(ByVal arrStrings() As String, ByVal Low As Integer, ByVal High As Integer) As Boolean
        Try
            If High > Low Then Array.Sort(arrStrings, Low, High - Low + 1, StringComparer.CurrentCultureIgnoreCase)
            Return True
        Catch ex As Exception
            WriteLOG("! QuickSortStrings: " & ex.Message, False, 0)
            Return False
        End Try
    End Function

    Public Function NetworkUserName() As String
        Return Environment.UserName
    End Function

    Public Function NetworkComputerName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' Hängt ein Pfad-Trennzeichen an, falls keines am Ende steht.
    ''' </summary>
    Public Function AddSlash(ByVal strPath As String) As String
        strPath = strPath & ""
        If strPath.EndsWith("\") Or strPath.EndsWith("/") Then Return strPath
        Return strPath & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Letzter Teil eines Pfades, z.B. "Kalender" aus "\\Postfach\Kalender" (Trennzeichen "" = "\").
    ''' </summary>
    Public Function LastPathName(ByVal strPath As String, ByVal strSep As String) As String
        If strSep = "" Then strSep = "\"
        strPath = strPath & ""
        Return Mid(strPath, InStrRev(strPath, strSep) + 1)
    End Function

    Public Sub ExplorerLOG()
        runURL(AppDataPath(), ProcessWindowStyle.Normal, False)
    End Sub

    Public Sub NotepadLOG()
        Try
            Process.Start("notepad.exe", """" & AppDataPath() & LOGFile & """")
        Catch ex As Exception
            WriteLOG("! NotepadLOG: " & ex.Message, False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Kopiert den Inhalt des Protokolls in die Zwischenablage.
    ''' </summary>
    Public Sub CopyLOG()
        Try
            Dim strLOG As String = LoadTextFile(AppDataPath() & LOGFile, "", System.Text.Encoding.UTF8)
            If strLOG <> "" Then System.Windows.Forms.Clipboard.SetText(strLOG)
        Catch ex As Exception
            WriteLOG("! CopyLOG: " & ex.Message, False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht das Protokoll, mit blnAsk erst nach Rückfrage.
    ''' </summary>
    Public Sub DeleteLOG(ByVal blnAsk As Boolean)
        Try
            If blnAsk AndAlso Not MsgBoxJN("Protokolldatei wirklich löschen?", eIcons.vbQuestion, "") Then Exit Sub
            IO.File.Delete(AppDataPath() & LOGFile)
        Catch ex As Exception
            WriteLOG("! DeleteLOG: " & ex.Message, False, 0)
        End Try
    End Sub

End Module
