Partial Class ToolTipText
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnClose As Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BtnClose = New Button
        Me.SuspendLayout()
        '
        'BtnClose
        '
        Me.BtnClose.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.BtnClose.Icon = Nothing
        Me.BtnClose.Location = New System.Drawing.Point(232, 8)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(16, 16)
        Me.BtnClose.Style = Button.BtnStyle.Close
        Me.BtnClose.TabIndex = 0
        Me.BtnClose.ToolTipTex = Nothing
        '
        'ToolTipText
        '
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.Controls.Add(Me.BtnClose)
        Me.Name = "ToolTipText"
        Me.Size = New System.Drawing.Size(256, 128)
        Me.ResumeLayout(False)

    End Sub

End Class
