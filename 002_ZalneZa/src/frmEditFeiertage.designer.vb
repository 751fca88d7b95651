<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFeiertage
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditFeiertage))
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Feiertage, die eingetragen werden", System.Windows.Forms.HorizontalAlignment.Right)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Feiertage, die ignoriert werden", System.Windows.Forms.HorizontalAlignment.Right)
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSelAll = New System.Windows.Forms.Button()
        Me.btnSelNone = New System.Windows.Forms.Button()
        Me.btnSelAuto = New System.Windows.Forms.Button()
        Me.btnSelGFTs = New System.Windows.Forms.Button()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnDoIt = New System.Windows.Forms.Button()
        Me.cbGroup = New System.Windows.Forms.CheckBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.chDescr = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chBLs = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvFeiertage = New System.Windows.Forms.ListView()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.lblBLKT = New System.Windows.Forms.Label()
        Me.picCountry = New System.Windows.Forms.PictureBox()
        Me.picBLKT = New System.Windows.Forms.PictureBox()
        CType(Me.picCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBLKT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelAll
        '
        Me.btnSelAll.AutoSize = True
        Me.btnSelAll.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelAll.Location = New System.Drawing.Point(12, 428)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(37, 25)
        Me.btnSelAll.TabIndex = 4
        Me.btnSelAll.Text = "Alle"
        Me.ttForm.SetToolTip(Me.btnSelAll, "Alle Feiertage markieren")
        '
        'btnSelNone
        '
        Me.btnSelNone.AutoSize = True
        Me.btnSelNone.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelNone.Location = New System.Drawing.Point(55, 428)
        Me.btnSelNone.Name = "btnSelNone"
        Me.btnSelNone.Size = New System.Drawing.Size(46, 25)
        Me.btnSelNone.TabIndex = 5
        Me.btnSelNone.Text = "Keine"
        Me.ttForm.SetToolTip(Me.btnSelNone, "Keine Feiertage markieren")
        '
        'btnSelAuto
        '
        Me.btnSelAuto.AutoSize = True
        Me.btnSelAuto.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelAuto.Location = New System.Drawing.Point(107, 428)
        Me.btnSelAuto.Name = "btnSelAuto"
        Me.btnSelAuto.Size = New System.Drawing.Size(85, 25)
        Me.btnSelAuto.TabIndex = 6
        Me.btnSelAuto.Text = "Automatisch"
        Me.ttForm.SetToolTip(Me.btnSelAuto, "Feiertage markieren, die für Ihr Bundesland/Kanton gelten")
        '
        'btnSelGFTs
        '
        Me.btnSelGFTs.AutoSize = True
        Me.btnSelGFTs.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSelGFTs.Location = New System.Drawing.Point(198, 428)
        Me.btnSelGFTs.Name = "btnSelGFTs"
        Me.btnSelGFTs.Size = New System.Drawing.Size(76, 25)
        Me.btnSelGFTs.TabIndex = 7
        Me.btnSelGFTs.Text = "Gesetzliche"
        Me.ttForm.SetToolTip(Me.btnSelGFTs, "Nur gesetzliche Feiertage markieren")
        '
        'btnDone
        '
        Me.btnDone.AutoSize = True
        Me.btnDone.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Location = New System.Drawing.Point(607, 430)
        Me.btnDone.MinimumSize = New System.Drawing.Size(0, 30)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 30)
        Me.btnDone.TabIndex = 10
        Me.btnDone.Text = "Abbrechen"
        '
        'btnDoIt
        '
        Me.btnDoIt.AutoSize = True
        Me.btnDoIt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnDoIt.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnDoIt.Image = CType(resources.GetObject("btnDoIt.Image"), System.Drawing.Image)
        Me.btnDoIt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDoIt.Location = New System.Drawing.Point(492, 430)
        Me.btnDoIt.MinimumSize = New System.Drawing.Size(0, 30)
        Me.btnDoIt.Name = "btnDoIt"
        Me.btnDoIt.Padding = New System.Windows.Forms.Padding(2)
        Me.btnDoIt.Size = New System.Drawing.Size(109, 30)
        Me.btnDoIt.TabIndex = 9
        Me.btnDoIt.Text = " Übernehmen"
        Me.btnDoIt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'cbGroup
        '
        Me.cbGroup.AutoSize = True
        Me.cbGroup.Image = CType(resources.GetObject("cbGroup.Image"), System.Drawing.Image)
        Me.cbGroup.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cbGroup.Location = New System.Drawing.Point(296, 428)
        Me.cbGroup.Name = "cbGroup"
        Me.cbGroup.Padding = New System.Windows.Forms.Padding(4)
        Me.cbGroup.Size = New System.Drawing.Size(109, 27)
        Me.cbGroup.TabIndex = 8
        Me.cbGroup.Text = "Gruppieren"
        Me.cbGroup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(42, 12)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(73, 15)
        Me.lblCountry.TabIndex = 0
        Me.lblCountry.Text = "Deutschland"
        '
        'chDescr
        '
        Me.chDescr.Text = "Feiertag"
        '
        'chDate
        '
        Me.chDate.Text = "Datum"
        '
        'chBLs
        '
        Me.chBLs.Text = "Bundesland/Kanton"
        Me.chBLs.Width = 376
        '
        'lvFeiertage
        '
        Me.lvFeiertage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvFeiertage.CheckBoxes = True
        Me.lvFeiertage.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chDescr, Me.chDate, Me.chBLs})
        Me.lvFeiertage.FullRowSelect = True
        ListViewGroup1.Header = "Feiertage, die eingetragen werden"
        ListViewGroup1.HeaderAlignment = System.Windows.Forms.HorizontalAlignment.Right
        ListViewGroup1.Name = "lvgActivated"
        ListViewGroup2.Header = "Feiertage, die ignoriert werden"
        ListViewGroup2.HeaderAlignment = System.Windows.Forms.HorizontalAlignment.Right
        ListViewGroup2.Name = "lvgDeactivated"
        Me.lvFeiertage.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2})
        Me.lvFeiertage.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFeiertage.HideSelection = False
        Me.lvFeiertage.Location = New System.Drawing.Point(12, 82)
        Me.lvFeiertage.Name = "lvFeiertage"
        Me.lvFeiertage.ShowItemToolTips = True
        Me.lvFeiertage.Size = New System.Drawing.Size(670, 340)
        Me.lvFeiertage.TabIndex = 3
        Me.lvFeiertage.UseCompatibleStateImageBehavior = False
        Me.lvFeiertage.View = System.Windows.Forms.View.Details
        '
        'lblPrompt
        '
        Me.lblPrompt.Location = New System.Drawing.Point(12, 56)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(615, 20)
        Me.lblPrompt.TabIndex = 2
        Me.lblPrompt.Text = "Legen Sie über die Kontrollkästchen fest, welche Feiertage in den oder die Kalend" &
    "er eingetragen werden sollen:"
        '
        'lblBLKT
        '
        Me.lblBLKT.AutoSize = True
        Me.lblBLKT.Location = New System.Drawing.Point(209, 12)
        Me.lblBLKT.Name = "lblBLKT"
        Me.lblBLKT.Size = New System.Drawing.Size(108, 15)
        Me.lblBLKT.TabIndex = 1
        Me.lblBLKT.Text = "Schleswig-Holstein"
        '
        'picCountry
        '
        Me.picCountry.BackColor = System.Drawing.Color.Transparent
        Me.picCountry.Location = New System.Drawing.Point(20, 12)
        Me.picCountry.Name = "picCountry"
        Me.picCountry.Size = New System.Drawing.Size(16, 16)
        Me.picCountry.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picCountry.TabIndex = 20
        Me.picCountry.TabStop = False
        '
        'picBLKT
        '
        Me.picBLKT.BackColor = System.Drawing.Color.Transparent
        Me.picBLKT.Location = New System.Drawing.Point(187, 12)
        Me.picBLKT.Name = "picBLKT"
        Me.picBLKT.Size = New System.Drawing.Size(16, 16)
        Me.picBLKT.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBLKT.TabIndex = 21
        Me.picBLKT.TabStop = False
        '
        'frmEditFeiertage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnDone
        Me.ClientSize = New System.Drawing.Size(694, 472)
        Me.Controls.Add(Me.picBLKT)
        Me.Controls.Add(Me.picCountry)
        Me.Controls.Add(Me.btnSelGFTs)
        Me.Controls.Add(Me.lblBLKT)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.cbGroup)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.btnDoIt)
        Me.Controls.Add(Me.btnSelAuto)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.btnSelNone)
        Me.Controls.Add(Me.lvFeiertage)
        Me.Controls.Add(Me.btnSelAll)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditFeiertage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Feiertage festlegen"
        CType(Me.picCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBLKT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents btnDoIt As System.Windows.Forms.Button
    Friend WithEvents btnSelAll As Button
    Friend WithEvents btnSelNone As Button
    Friend WithEvents btnSelAuto As Button
    Friend WithEvents cbGroup As CheckBox
    Friend WithEvents btnSelGFTs As Button
    Friend WithEvents lblCountry As Label
    Friend WithEvents chDescr As ColumnHeader
    Friend WithEvents chDate As ColumnHeader
    Friend WithEvents chBLs As ColumnHeader
    Friend WithEvents lvFeiertage As ListView
    Friend WithEvents lblPrompt As Label
    Friend WithEvents lblBLKT As Label
    Friend WithEvents picCountry As PictureBox
    Friend WithEvents picBLKT As PictureBox
End Class
