<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCats
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditCats))
        Me.lvMasterCats = New System.Windows.Forms.ListView
        Me.chCatName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.chShortcut = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.lblMasterCats = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnRename = New System.Windows.Forms.Button
        Me.btnDone = New System.Windows.Forms.Button
        Me.grpColors = New System.Windows.Forms.GroupBox
        Me.btnColorNone = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.clShortcut = New System.Windows.Forms.ComboBox
        Me.grpColors.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvMasterCats
        '
        Me.lvMasterCats.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvMasterCats.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chCatName, Me.chShortcut})
        Me.lvMasterCats.FullRowSelect = True
        Me.lvMasterCats.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvMasterCats.HideSelection = False
        Me.lvMasterCats.Location = New System.Drawing.Point(11, 37)
        Me.lvMasterCats.MultiSelect = False
        Me.lvMasterCats.Name = "lvMasterCats"
        Me.lvMasterCats.ShowGroups = False
        Me.lvMasterCats.Size = New System.Drawing.Size(400, 272)
        Me.lvMasterCats.TabIndex = 137
        Me.lvMasterCats.UseCompatibleStateImageBehavior = False
        Me.lvMasterCats.View = System.Windows.Forms.View.Details
        '
        'chCatName
        '
        Me.chCatName.Text = "Name"
        Me.chCatName.Width = 200
        '
        'chShortcut
        '
        Me.chShortcut.Text = "Tastaturkürzel"
        Me.chShortcut.Width = 100
        '
        'lblMasterCats
        '
        Me.lblMasterCats.Location = New System.Drawing.Point(11, 11)
        Me.lblMasterCats.Margin = New System.Windows.Forms.Padding(3)
        Me.lblMasterCats.Name = "lblMasterCats"
        Me.lblMasterCats.Size = New System.Drawing.Size(137, 20)
        Me.lblMasterCats.TabIndex = 136
        Me.lblMasterCats.Text = "Verfügbare Kategorien:"
        '
        'btnAdd
        '
        Me.btnAdd.AutoSize = True
        Me.btnAdd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdd.Location = New System.Drawing.Point(343, 315)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Padding = New System.Windows.Forms.Padding(2)
        Me.btnAdd.Size = New System.Drawing.Size(68, 29)
        Me.btnAdd.TabIndex = 138
        Me.btnAdd.Text = "Neu..."
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ttForm.SetToolTip(Me.btnAdd, "Neue Kategorie anlegen")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.AutoSize = True
        Me.btnDelete.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.Location = New System.Drawing.Point(11, 315)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Padding = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Size = New System.Drawing.Size(90, 29)
        Me.btnDelete.TabIndex = 139
        Me.btnDelete.Text = "Löschen..."
        Me.btnDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ttForm.SetToolTip(Me.btnDelete, "Markierte Kategorie löschen")
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnRename
        '
        Me.btnRename.AutoSize = True
        Me.btnRename.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnRename.Image = CType(resources.GetObject("btnRename.Image"), System.Drawing.Image)
        Me.btnRename.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRename.Location = New System.Drawing.Point(210, 315)
        Me.btnRename.Margin = New System.Windows.Forms.Padding(3, 3, 12, 3)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Padding = New System.Windows.Forms.Padding(2)
        Me.btnRename.Size = New System.Drawing.Size(118, 29)
        Me.btnRename.TabIndex = 140
        Me.btnRename.Text = "Umbenennen..."
        Me.btnRename.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ttForm.SetToolTip(Me.btnRename, "Markierte Kategorie umbenennen")
        Me.btnRename.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.AutoSize = True
        Me.btnDone.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnDone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDone.Location = New System.Drawing.Point(508, 314)
        Me.btnDone.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnDone.MinimumSize = New System.Drawing.Size(0, 30)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Padding = New System.Windows.Forms.Padding(2)
        Me.btnDone.Size = New System.Drawing.Size(76, 30)
        Me.btnDone.TabIndex = 142
        Me.btnDone.Tag = ""
        Me.btnDone.Text = "Schließen"
        Me.ttForm.SetToolTip(Me.btnDone, "Dialog schließen, zurück zur Anwendung")
        '
        'grpColors
        '
        Me.grpColors.Controls.Add(Me.btnColorNone)
        Me.grpColors.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpColors.Location = New System.Drawing.Point(422, 65)
        Me.grpColors.Margin = New System.Windows.Forms.Padding(8, 3, 3, 3)
        Me.grpColors.Name = "grpColors"
        Me.grpColors.Size = New System.Drawing.Size(161, 165)
        Me.grpColors.TabIndex = 141
        Me.grpColors.TabStop = False
        Me.grpColors.Text = "Farbe"
        '
        'btnColorNone
        '
        Me.btnColorNone.BackColor = System.Drawing.Color.Transparent
        Me.btnColorNone.FlatAppearance.BorderSize = 0
        Me.btnColorNone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorNone.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnColorNone.Image = CType(resources.GetObject("btnColorNone.Image"), System.Drawing.Image)
        Me.btnColorNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnColorNone.Location = New System.Drawing.Point(6, 22)
        Me.btnColorNone.Name = "btnColorNone"
        Me.btnColorNone.Size = New System.Drawing.Size(100, 24)
        Me.btnColorNone.TabIndex = 0
        Me.btnColorNone.Tag = "0"
        Me.btnColorNone.Text = "Keine"
        Me.btnColorNone.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.clShortcut)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(422, 241)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(161, 50)
        Me.GroupBox1.TabIndex = 143
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tastaturkürzel"
        '
        'clShortcut
        '
        Me.clShortcut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.clShortcut.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clShortcut.FormattingEnabled = True
        Me.clShortcut.Items.AddRange(New Object() {"Ohne", "Strg+F2", "Strg+F3", "Strg+F4", "Strg+F5", "Strg+F6", "Strg+F7", "Strg+F8", "Strg+F9", "Strg+F10", "Strg+F11", "Strg+F12"})
        Me.clShortcut.Location = New System.Drawing.Point(6, 22)
        Me.clShortcut.Name = "clShortcut"
        Me.clShortcut.Size = New System.Drawing.Size(149, 23)
        Me.clShortcut.TabIndex = 0
        '
        'frmEditCats
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnDone
        Me.ClientSize = New System.Drawing.Size(594, 355)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.grpColors)
        Me.Controls.Add(Me.btnRename)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lvMasterCats)
        Me.Controls.Add(Me.lblMasterCats)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditCats"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Kategorien bearbeiten"
        Me.grpColors.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvMasterCats As System.Windows.Forms.ListView
    Friend WithEvents chCatName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblMasterCats As System.Windows.Forms.Label
    Friend WithEvents chShortcut As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents grpColors As System.Windows.Forms.GroupBox
    Friend WithEvents btnColorNone As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clShortcut As System.Windows.Forms.ComboBox
End Class
