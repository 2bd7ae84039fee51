' Places four arrow buttons in a cross pattern and re-raises each button's Click as a single
' DirectionChange event. The event carries a PadEventArgs holding the matching direction. On every
' resize the four buttons are laid out again to fit the control.
Option Explicit On 

Partial Public Class Pad : Inherits System.Windows.Forms.UserControl

 Public Sub New()
   MyBase.New()

   InitializeComponent()
 End Sub

 Public Event DirectionChange(ByVal sender As Object, ByVal e As PadEventArgs)

 Private Sub btnUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUp.Click
   RaiseEvent DirectionChange(Me, New PadEventArgs(PadDirection.Up))
 End Sub

 Private Sub btnRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRight.Click
   RaiseEvent DirectionChange(Me, New PadEventArgs(PadDirection.Right))
 End Sub

 Private Sub btnDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDown.Click
   RaiseEvent DirectionChange(Me, New PadEventArgs(PadDirection.Down))
 End Sub

 Private Sub btnLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLeft.Click
   RaiseEvent DirectionChange(Me, New PadEventArgs(PadDirection.Left))
 End Sub

 Private Sub On_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
   Dim side As Integer
   If Width < Height Then
     ' Each side is one third of the smaller dimension, rounded to an Integer. For a 90×60
     ' control, side is 20. Up goes to (20,0), Down to (20,40), Left to (0,20) and Right to
     ' (40,20), leaving the centre cell empty.
     side = Width / 3
   Else
     side = Height / 3
   End If
   btnUp.Size = New System.Drawing.Size(side, side)
   btnDown.Size = New System.Drawing.Size(side, side)
   btnLeft.Size = New System.Drawing.Size(side, side)
   btnRight.Size = New System.Drawing.Size(side, side)
   btnUp.Location = New System.Drawing.Point(side, 0)
   btnDown.Location = New System.Drawing.Point(side, 2 * side)
   btnLeft.Location = New System.Drawing.Point(0, side)
   btnRight.Location = New System.Drawing.Point(2 * side, side)
 End Sub
End Class
