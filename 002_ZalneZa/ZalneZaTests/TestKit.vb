''' <summary>
''' Helpers of the tests: clean settings and log, and answering the modal dialogs that the add-in
''' opens (a timer ticks inside their message loop, reads them and clicks a button).
''' </summary>
Public Module TestKit

    ''' <summary>
    ''' Removes the add-in's settings, log and FF.dat; the thread gets the add-in's culture (de-DE).
    ''' </summary>
    Public Sub Aufraeumen()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Threading.Thread.CurrentThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            DeleteSetting("DranoNia")
        Catch ex As Exception
        End Try
        IO.File.Delete(AppDataPath() & LOGFile)
        IO.File.Delete(AppDataPath() & "FF.dat")
    End Sub

    Public Function LogText() As String
        Dim strFile As String = AppDataPath() & LOGFile
        Return If(IO.File.Exists(strFile), IO.File.ReadAllText(strFile), "")
    End Function

    ''' <summary>
    ''' Runs the action; each modal dialog it opens is read (its caption and all texts) and
    ''' answered with the next of the given button captions (a "=text" answer first fills its
    ''' text box); without an answer left the dialog is closed. Returns the texts read.
    ''' </summary>
    Public Function Dialoge(action As Action, ParamArray antworten() As String) As List(Of String)
        Dim texte As New List(Of String)
        Dim offen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim naechste As Integer = 0
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                    If offen.Contains(f) OrElse Not f.Modal OrElse Not f.Visible Then Continue For
                    offen.Add(f)
                    texte.Add(AlleTexte(f))
                    Dim strAntwort As String = If(naechste <= UBound(antworten), antworten(naechste), Nothing)
                    naechste += 1
                    If strAntwort IsNot Nothing AndAlso strAntwort.StartsWith("=") Then
                        Finde(Of TextBox)(f, Function(c) True).Text = strAntwort.Substring(1)
                        strAntwort = If(naechste <= UBound(antworten), antworten(naechste), Nothing)
                        naechste += 1
                    End If
                    Dim b As Button = If(strAntwort Is Nothing, Nothing, Finde(Of Button)(f, Function(c) c.Text.Replace("&", "") = strAntwort))
                    If b IsNot Nothing Then b.PerformClick() Else f.Close()
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texte
    End Function

    Public Function AlleTexte(c As Control) As String
        Dim s As String = c.Text
        For Each k As Control In c.Controls
            s &= vbLf & AlleTexte(k)
        Next
        Return s
    End Function

    Public Function Finde(Of T As Control)(c As Control, passt As Func(Of T, Boolean)) As T
        For Each k As Control In c.Controls
            If TypeOf k Is T AndAlso passt(DirectCast(k, T)) Then Return DirectCast(k, T)
            Dim r As T = Finde(Of T)(k, passt)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

End Module
