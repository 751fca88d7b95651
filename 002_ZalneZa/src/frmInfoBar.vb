' Shows a small info window at 100,100 when it loads and closes it when the form or its label is
' double-clicked.
Imports System.Math


Public Class frmInfoBar

    Public Sub New()
        ' Runs before InitializeComponent so the controls created there are drawn with visual
        ' styles.
        System.Windows.Forms.Application.EnableVisualStyles()
        InitializeComponent()
    End Sub

    Private Sub frmInfoBar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub frmInfoBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An error in any step below is skipped and the next line still runs.
        On Error Resume Next

        Top = 100
        Left = 100
        SetFormOptics(Me, True, Nothing, False)
        Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        BringToFront() : DoEvents()

    End Sub

    Private Sub frmInfoBar_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick
        On Error Resume Next
        Close()
    End Sub

    Private Sub lblInfo_DoubleClick(sender As Object, e As EventArgs) Handles lblInfo.DoubleClick
        On Error Resume Next
        Close()
    End Sub


End Class
