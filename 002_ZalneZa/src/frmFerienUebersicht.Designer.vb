<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFerienUebersicht
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFerienUebersicht))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.picDummy = New System.Windows.Forms.PictureBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.pnlLegend = New System.Windows.Forms.Panel()
        Me.lblLegend8 = New System.Windows.Forms.Label()
        Me.lblLegend7 = New System.Windows.Forms.Label()
        Me.lblLegend6 = New System.Windows.Forms.Label()
        Me.lblLegend5 = New System.Windows.Forms.Label()
        Me.lblLegend4 = New System.Windows.Forms.Label()
        Me.lblLegend3 = New System.Windows.Forms.Label()
        Me.lblLegend2 = New System.Windows.Forms.Label()
        Me.lblLegend1 = New System.Windows.Forms.Label()
        Me.picLegend8 = New System.Windows.Forms.PictureBox()
        Me.picLegend7 = New System.Windows.Forms.PictureBox()
        Me.picLegend6 = New System.Windows.Forms.PictureBox()
        Me.picLegend5 = New System.Windows.Forms.PictureBox()
        Me.picLegend4 = New System.Windows.Forms.PictureBox()
        Me.picLegend3 = New System.Windows.Forms.PictureBox()
        Me.picLegend2 = New System.Windows.Forms.PictureBox()
        Me.picLegend1 = New System.Windows.Forms.PictureBox()
        Me.clYear = New ZalneZa.MyImageComboBox()
        Me.clCountry = New ZalneZa.MyImageComboBox()
        Me.lblBLKT = New System.Windows.Forms.Label()
        Me.clBLKT = New ZalneZa.MyImageComboBox()
        Me.lvFerien = New System.Windows.Forms.ListView()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain.SuspendLayout()
        CType(Me.picDummy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLegend.SuspendLayout()
        CType(Me.picLegend8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegend1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.picDummy)
        Me.pnlMain.Controls.Add(Me.lblCountry)
        Me.pnlMain.Controls.Add(Me.lblYear)
        Me.pnlMain.Controls.Add(Me.pnlLegend)
        Me.pnlMain.Controls.Add(Me.clYear)
        Me.pnlMain.Controls.Add(Me.clCountry)
        Me.pnlMain.Controls.Add(Me.lblBLKT)
        Me.pnlMain.Controls.Add(Me.clBLKT)
        Me.pnlMain.Controls.Add(Me.lvFerien)
        Me.pnlMain.Controls.Add(Me.btnDone)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlMain.Size = New System.Drawing.Size(944, 512)
        Me.pnlMain.TabIndex = 0
        '
        'picDummy
        '
        Me.picDummy.BackColor = System.Drawing.Color.Transparent
        Me.picDummy.Location = New System.Drawing.Point(837, 14)
        Me.picDummy.Name = "picDummy"
        Me.picDummy.Size = New System.Drawing.Size(45, 30)
        Me.picDummy.TabIndex = 31
        Me.picDummy.TabStop = False
        Me.picDummy.Visible = False
        '
        'lblCountry
        '
        Me.lblCountry.Location = New System.Drawing.Point(129, 17)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(40, 22)
        Me.lblCountry.TabIndex = 2
        Me.lblCountry.Text = "Land:"
        Me.ttForm.SetToolTip(Me.lblCountry, "Übersicht für Bundesland/Kanton")
        '
        'lblYear
        '
        Me.lblYear.Location = New System.Drawing.Point(12, 17)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(35, 22)
        Me.lblYear.TabIndex = 0
        Me.lblYear.Text = "Jahr:"
        Me.ttForm.SetToolTip(Me.lblYear, "Übersicht für Bundesland/Kanton")
        '
        'pnlLegend
        '
        Me.pnlLegend.Controls.Add(Me.lblLegend8)
        Me.pnlLegend.Controls.Add(Me.lblLegend7)
        Me.pnlLegend.Controls.Add(Me.lblLegend6)
        Me.pnlLegend.Controls.Add(Me.lblLegend5)
        Me.pnlLegend.Controls.Add(Me.lblLegend4)
        Me.pnlLegend.Controls.Add(Me.lblLegend3)
        Me.pnlLegend.Controls.Add(Me.lblLegend2)
        Me.pnlLegend.Controls.Add(Me.lblLegend1)
        Me.pnlLegend.Controls.Add(Me.picLegend8)
        Me.pnlLegend.Controls.Add(Me.picLegend7)
        Me.pnlLegend.Controls.Add(Me.picLegend6)
        Me.pnlLegend.Controls.Add(Me.picLegend5)
        Me.pnlLegend.Controls.Add(Me.picLegend4)
        Me.pnlLegend.Controls.Add(Me.picLegend3)
        Me.pnlLegend.Controls.Add(Me.picLegend2)
        Me.pnlLegend.Controls.Add(Me.picLegend1)
        Me.pnlLegend.Location = New System.Drawing.Point(12, 398)
        Me.pnlLegend.Name = "pnlLegend"
        Me.pnlLegend.Size = New System.Drawing.Size(814, 103)
        Me.pnlLegend.TabIndex = 7
        '
        'lblLegend8
        '
        Me.lblLegend8.AutoSize = True
        Me.lblLegend8.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend8.Location = New System.Drawing.Point(383, 80)
        Me.lblLegend8.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend8.Name = "lblLegend8"
        Me.lblLegend8.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend8.TabIndex = 7
        Me.lblLegend8.Text = "lblLegend8"
        Me.lblLegend8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend7
        '
        Me.lblLegend7.AutoSize = True
        Me.lblLegend7.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend7.Location = New System.Drawing.Point(383, 54)
        Me.lblLegend7.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend7.Name = "lblLegend7"
        Me.lblLegend7.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend7.TabIndex = 5
        Me.lblLegend7.Text = "lblLegend7"
        Me.lblLegend7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend6
        '
        Me.lblLegend6.AutoSize = True
        Me.lblLegend6.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend6.Location = New System.Drawing.Point(383, 28)
        Me.lblLegend6.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend6.Name = "lblLegend6"
        Me.lblLegend6.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend6.TabIndex = 3
        Me.lblLegend6.Text = "lblLegend6"
        Me.lblLegend6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend5
        '
        Me.lblLegend5.AutoSize = True
        Me.lblLegend5.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend5.Location = New System.Drawing.Point(383, 3)
        Me.lblLegend5.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend5.Name = "lblLegend5"
        Me.lblLegend5.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend5.TabIndex = 1
        Me.lblLegend5.Text = "lblLegend5"
        Me.lblLegend5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend4
        '
        Me.lblLegend4.AutoSize = True
        Me.lblLegend4.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend4.Location = New System.Drawing.Point(31, 80)
        Me.lblLegend4.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend4.Name = "lblLegend4"
        Me.lblLegend4.Size = New System.Drawing.Size(65, 13)
        Me.lblLegend4.TabIndex = 6
        Me.lblLegend4.Text = "lbLegend4"
        Me.lblLegend4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend3
        '
        Me.lblLegend3.AutoSize = True
        Me.lblLegend3.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend3.Location = New System.Drawing.Point(31, 54)
        Me.lblLegend3.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend3.Name = "lblLegend3"
        Me.lblLegend3.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend3.TabIndex = 4
        Me.lblLegend3.Text = "lblLegend3"
        Me.lblLegend3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend2
        '
        Me.lblLegend2.AutoSize = True
        Me.lblLegend2.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend2.Location = New System.Drawing.Point(31, 28)
        Me.lblLegend2.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend2.Name = "lblLegend2"
        Me.lblLegend2.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend2.TabIndex = 2
        Me.lblLegend2.Text = "lblLegend2"
        Me.lblLegend2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLegend1
        '
        Me.lblLegend1.AutoSize = True
        Me.lblLegend1.BackColor = System.Drawing.Color.Transparent
        Me.lblLegend1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLegend1.Location = New System.Drawing.Point(31, 3)
        Me.lblLegend1.Margin = New System.Windows.Forms.Padding(8, 0, 3, 0)
        Me.lblLegend1.Name = "lblLegend1"
        Me.lblLegend1.Size = New System.Drawing.Size(68, 13)
        Me.lblLegend1.TabIndex = 0
        Me.lblLegend1.Text = "lblLegend1"
        Me.lblLegend1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picLegend8
        '
        Me.picLegend8.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend8.Location = New System.Drawing.Point(352, 80)
        Me.picLegend8.Name = "picLegend8"
        Me.picLegend8.Size = New System.Drawing.Size(20, 20)
        Me.picLegend8.TabIndex = 41
        Me.picLegend8.TabStop = False
        '
        'picLegend7
        '
        Me.picLegend7.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend7.Location = New System.Drawing.Point(352, 54)
        Me.picLegend7.Name = "picLegend7"
        Me.picLegend7.Size = New System.Drawing.Size(20, 20)
        Me.picLegend7.TabIndex = 39
        Me.picLegend7.TabStop = False
        '
        'picLegend6
        '
        Me.picLegend6.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend6.Location = New System.Drawing.Point(352, 28)
        Me.picLegend6.Name = "picLegend6"
        Me.picLegend6.Size = New System.Drawing.Size(20, 20)
        Me.picLegend6.TabIndex = 37
        Me.picLegend6.TabStop = False
        '
        'picLegend5
        '
        Me.picLegend5.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend5.Location = New System.Drawing.Point(352, 3)
        Me.picLegend5.Name = "picLegend5"
        Me.picLegend5.Size = New System.Drawing.Size(20, 20)
        Me.picLegend5.TabIndex = 35
        Me.picLegend5.TabStop = False
        '
        'picLegend4
        '
        Me.picLegend4.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend4.Location = New System.Drawing.Point(3, 80)
        Me.picLegend4.Name = "picLegend4"
        Me.picLegend4.Size = New System.Drawing.Size(20, 20)
        Me.picLegend4.TabIndex = 33
        Me.picLegend4.TabStop = False
        '
        'picLegend3
        '
        Me.picLegend3.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend3.Location = New System.Drawing.Point(3, 54)
        Me.picLegend3.Name = "picLegend3"
        Me.picLegend3.Size = New System.Drawing.Size(20, 20)
        Me.picLegend3.TabIndex = 31
        Me.picLegend3.TabStop = False
        Me.picLegend3.Tag = ""
        '
        'picLegend2
        '
        Me.picLegend2.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend2.Location = New System.Drawing.Point(3, 28)
        Me.picLegend2.Name = "picLegend2"
        Me.picLegend2.Size = New System.Drawing.Size(20, 20)
        Me.picLegend2.TabIndex = 29
        Me.picLegend2.TabStop = False
        Me.picLegend2.Tag = ""
        '
        'picLegend1
        '
        Me.picLegend1.BackColor = System.Drawing.Color.Moccasin
        Me.picLegend1.Location = New System.Drawing.Point(3, 3)
        Me.picLegend1.Name = "picLegend1"
        Me.picLegend1.Size = New System.Drawing.Size(20, 20)
        Me.picLegend1.TabIndex = 27
        Me.picLegend1.TabStop = False
        Me.picLegend1.Tag = ""
        '
        'clYear
        '
        Me.clYear.DropDownWidth = 100
        Me.clYear.Location = New System.Drawing.Point(53, 14)
        Me.clYear.Name = "clYear"
        Me.clYear.SelectedItem = Nothing
        Me.clYear.Size = New System.Drawing.Size(70, 24)
        Me.clYear.TabIndex = 1
        '
        'clCountry
        '
        Me.clCountry.DropDownWidth = 214
        Me.clCountry.ItemHeight = 20
        Me.clCountry.Location = New System.Drawing.Point(175, 14)
        Me.clCountry.Name = "clCountry"
        Me.clCountry.SelectedItem = Nothing
        Me.clCountry.Size = New System.Drawing.Size(191, 26)
        Me.clCountry.Sorted = True
        Me.clCountry.TabIndex = 3
        Me.ttForm.SetToolTip(Me.clCountry, "Land für Übersicht wählen")
        '
        'lblBLKT
        '
        Me.lblBLKT.Location = New System.Drawing.Point(372, 17)
        Me.lblBLKT.Name = "lblBLKT"
        Me.lblBLKT.Size = New System.Drawing.Size(77, 22)
        Me.lblBLKT.TabIndex = 4
        Me.lblBLKT.Text = "Bundesland:"
        Me.ttForm.SetToolTip(Me.lblBLKT, "Übersicht für Bundesland/Kanton")
        '
        'clBLKT
        '
        Me.clBLKT.DropDownWidth = 214
        Me.clBLKT.ItemHeight = 20
        Me.clBLKT.Location = New System.Drawing.Point(455, 14)
        Me.clBLKT.Name = "clBLKT"
        Me.clBLKT.SelectedItem = Nothing
        Me.clBLKT.Size = New System.Drawing.Size(220, 26)
        Me.clBLKT.Sorted = True
        Me.clBLKT.TabIndex = 5
        Me.ttForm.SetToolTip(Me.clBLKT, "Bundesland/Kanton für Übersicht")
        '
        'lvFerien
        '
        Me.lvFerien.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvFerien.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvFerien.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFerien.HideSelection = False
        Me.lvFerien.Location = New System.Drawing.Point(11, 58)
        Me.lvFerien.Margin = New System.Windows.Forms.Padding(3, 16, 3, 3)
        Me.lvFerien.MultiSelect = False
        Me.lvFerien.Name = "lvFerien"
        Me.lvFerien.ShowGroups = False
        Me.lvFerien.ShowItemToolTips = True
        Me.lvFerien.Size = New System.Drawing.Size(922, 334)
        Me.lvFerien.TabIndex = 6
        Me.lvFerien.UseCompatibleStateImageBehavior = False
        Me.lvFerien.View = System.Windows.Forms.View.Details
        '
        'btnDone
        '
        Me.btnDone.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnDone.Location = New System.Drawing.Point(832, 469)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(100, 32)
        Me.btnDone.TabIndex = 8
        Me.btnDone.Text = "Schließen"
        Me.ttForm.SetToolTip(Me.btnDone, "Dialog schließen")
        '
        'frmFerienUebersicht
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(944, 512)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFerienUebersicht"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ferienübersicht"
        Me.pnlMain.ResumeLayout(False)
        CType(Me.picDummy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLegend.ResumeLayout(False)
        Me.pnlLegend.PerformLayout()
        CType(Me.picLegend8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegend1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
#Region " Control Items "
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents lvFerien As System.Windows.Forms.ListView
    Friend WithEvents lblBLKT As System.Windows.Forms.Label
    Friend WithEvents pnlLegend As System.Windows.Forms.Panel
    Friend WithEvents picLegend2 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend1 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend8 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend7 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend6 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend5 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend4 As System.Windows.Forms.PictureBox
    Friend WithEvents picLegend3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents lblLegend8 As System.Windows.Forms.Label
    Friend WithEvents lblLegend7 As System.Windows.Forms.Label
    Friend WithEvents lblLegend6 As System.Windows.Forms.Label
    Friend WithEvents lblLegend5 As System.Windows.Forms.Label
    Friend WithEvents lblLegend4 As System.Windows.Forms.Label
    Friend WithEvents lblLegend3 As System.Windows.Forms.Label
    Friend WithEvents lblLegend2 As System.Windows.Forms.Label
    Friend WithEvents lblLegend1 As System.Windows.Forms.Label
    Friend WithEvents picDummy As System.Windows.Forms.PictureBox
    Friend WithEvents clBLKT As MyImageComboBox
    Friend WithEvents clCountry As MyImageComboBox
    Friend WithEvents clYear As MyImageComboBox

#End Region
End Class
