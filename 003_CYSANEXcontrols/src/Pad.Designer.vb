Partial Public Class Pad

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
 Friend WithEvents btnRight As Button
 Friend WithEvents btnUp As Button
 Friend WithEvents btnLeft As Button
 Friend WithEvents btnDown As Button
 <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
   btnRight = New controls.Button
   btnUp = New controls.Button
   btnLeft = New controls.Button
   btnDown = New controls.Button
   Me.SuspendLayout()
   '
   'btnRight
   '
   btnRight.BtnState = System.Windows.Forms.ButtonState.Normal
   btnRight.Icon = Nothing
   btnRight.Location = New System.Drawing.Point(80, 32)
   btnRight.Name = "btnRight"
   btnRight.Size = New System.Drawing.Size(32, 48)
   btnRight.Style = Button.BtnStyle.TriangleRight
   btnRight.TabIndex = 0
   btnRight.ToolTipTex = Nothing
   '
   'btnUp
   '
   btnUp.BtnState = System.Windows.Forms.ButtonState.Normal
   btnUp.Icon = Nothing
   btnUp.Location = New System.Drawing.Point(32, 0)
   btnUp.Name = "btnUp"
   btnUp.Size = New System.Drawing.Size(48, 32)
   btnUp.Style = Button.BtnStyle.TriangleUp
   btnUp.TabIndex = 1
   btnUp.ToolTipTex = Nothing
   '
   'btnLeft
   '
   btnLeft.BtnState = System.Windows.Forms.ButtonState.Normal
   btnLeft.Icon = Nothing
   btnLeft.Location = New System.Drawing.Point(0, 32)
   btnLeft.Name = "btnLeft"
   btnLeft.Size = New System.Drawing.Size(32, 48)
   btnLeft.Style = Button.BtnStyle.TriangleLeft
   btnLeft.TabIndex = 2
   btnLeft.ToolTipTex = Nothing
   '
   'btnDown
   '
   btnDown.BtnState = System.Windows.Forms.ButtonState.Normal
   btnDown.Icon = Nothing
   btnDown.Location = New System.Drawing.Point(32, 80)
   btnDown.Name = "btnDown"
   btnDown.Size = New System.Drawing.Size(48, 32)
   btnDown.Style = Button.BtnStyle.TriangleDown
   btnDown.TabIndex = 3
   btnDown.ToolTipTex = Nothing
   '
   'Pad
   '
   Me.Controls.Add(btnDown)
   Me.Controls.Add(btnLeft)
   Me.Controls.Add(btnUp)
   Me.Controls.Add(btnRight)
   Me.Name = "Pad"
   Me.Size = New System.Drawing.Size(112, 112)
   Me.ResumeLayout(False)

 End Sub

End Class
