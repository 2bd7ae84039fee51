<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VScrollBar
    Inherits ScrollBar

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnUp = New Button
        Me.btnDown = New Button
        Me.btnMiddle = New Button
        Me.SuspendLayout()
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnUp.Icon = Nothing
        Me.btnUp.Location = New System.Drawing.Point(0, 0)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(21, 22)
        Me.btnUp.Style = Button.BtnStyle.TriangleUp
        Me.btnUp.TabIndex = 0
        Me.btnUp.ToolTipTex = Nothing
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnDown.Icon = Nothing
        Me.btnDown.Location = New System.Drawing.Point(0, 128)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(22, 22)
        Me.btnDown.Style = Button.BtnStyle.TriangleDown
        Me.btnDown.TabIndex = 1
        Me.btnDown.ToolTipTex = Nothing
        '
        'btnMiddle
        '
        Me.btnMiddle.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMiddle.BtnState = System.Windows.Forms.ButtonState.Flat
        Me.btnMiddle.Icon = Nothing
        Me.btnMiddle.Location = New System.Drawing.Point(0, 19)
        Me.btnMiddle.Name = "btnMiddle"
        Me.btnMiddle.Size = New System.Drawing.Size(21, 22)
        Me.btnMiddle.Style = Button.BtnStyle.Close
        Me.btnMiddle.TabIndex = 2
        Me.btnMiddle.ToolTipTex = Nothing
        '
        'VScrollBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnMiddle)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Maximum = 100
        Me.Name = "VScrollBar"
        Me.Size = New System.Drawing.Size(22, 150)
        Me.LargeChange = 10.0!
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents btnUp As Button
    Friend WithEvents btnDown As Button
    Friend WithEvents btnMiddle As Button

End Class
