' Stand-in host: plays Outlook for the add-in and no more. It registers Outlook's InstallRoot,
' makes the Outlook stand-in, loads ZalneZa.AddinModule, raises its start-up events and shows a
' window with a button per ribbon button and the default calendar's items; closing the window
' raises AddinBeginShutdown.

Public Module OutlookHost

    ''' <summary>Loads the add-in into the given Outlook and raises its start-up events, as Outlook does.</summary>
    Public Function StartAddin(app As Microsoft.Office.Interop.Outlook.Application) As AddinExpress.MSO.ADXAddinModule
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Office\16.0\Outlook\InstallRoot", "Path", dir)
        System.Reflection.Assembly.LoadFrom(IO.Path.Combine(dir, "ZalneZa.dll"))
        Dim addin As AddinExpress.MSO.ADXAddinModule = CreateObject("ZalneZa.AddinModule")
        addin.HostApplication = app
        app.COMAddIns.Add(New Microsoft.Office.Core.COMAddIn With {.Description = addin.AddinName, .Connect = True})
        addin.RaiseAddinInitialize()
        addin.RaiseOnRibbonBeforeLoad()
        addin.RaiseOnRibbonLoaded()
        addin.RaiseAddinStartupComplete()
        Return addin
    End Function

    <STAThread>
    Public Sub Main()
        Dim app As New Microsoft.Office.Interop.Outlook.Application
        Dim addin = StartAddin(app)
        Dim cal = app.Session.Profile.Stores.DefaultStore.GetDefaultFolder(Redemption.rdoDefaultFolders.olFolderCalendar)
        Dim frm As New System.Windows.Forms.Form With {.Text = "Outlook", .Width = 700, .Height = 500}
        Dim bar As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True}
        Dim lst As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Dim fill = Sub()
                       lst.Items.Clear()
                       For Each appt As Object In cal.Items
                           lst.Items.Add(Format(appt.Start, "dd.MM.yyyy") & " - " & Format(appt.End, "dd.MM.yyyy") & "  " & appt.Subject & "  [" & appt.Categories & "]")
                       Next
                   End Sub
        For Each c In addin.RibbonControls()
            If TypeOf c Is AddinExpress.MSO.ADXRibbonButton OrElse TypeOf c Is AddinExpress.MSO.ADXRibbonSplitButton Then
                Dim btn As New System.Windows.Forms.Button With {.Text = c.Caption, .AutoSize = True}
                AddHandler btn.Click, Sub()
                                          c.PerformClick()
                                          fill()
                                      End Sub
                bar.Controls.Add(btn)
            End If
        Next
        frm.Controls.AddRange({lst, bar})
        AddHandler frm.FormClosed, Sub() addin.RaiseAddinBeginShutdown()
        fill()
        System.Windows.Forms.Application.Run(frm)
    End Sub

End Module
