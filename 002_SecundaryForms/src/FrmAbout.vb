' About dialog showing a demo notice and the application's product version. A user close only
' hides it, so the same instance can be shown again.
Option Strict On
Option Explicit On 

Public Class FrmAbout

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Initialize()
    End Sub

    Public Sub Initialize()
        Me.lblVersion.Text = "At the moment this is only a test Demo." & Microsoft.VisualBasic.vbNewLine & _
                             "Version Number " & Application.ProductVersion
    End Sub

    Private Sub FrmAbout_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Hide()
        ' Only user-initiated closes are cancelled; other reasons still close the form.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
    End Sub
End Class
