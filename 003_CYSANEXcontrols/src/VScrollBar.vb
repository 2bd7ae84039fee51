' Vertical scroll bar made of an up arrow, a draggable thumb (btnMiddle) and a down arrow stacked
' along the height. The arrows move the value by the small step and presses on the bar move it by
' the large step. Dragging the thumb converts its top edge into intValue directly. Every path
' raises Scroll, and the thumb is then placed from the value, or by the drag itself. intMidBtnLoc
' links the thumb's MouseDown to its MouseMove handler.
Imports System.Math

<CLSCompliant(True), System.ComponentModel.DesignTimeVisible(True)> _
Public Class VScrollBar

    Private intMidBtnLoc As Point

    ''' <summary>
    ''' Keeps the bar's thickness within 20–50 pixels; 70 is stored as 50 and 15 as 20.
    ''' </summary>
    Public Overloads Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            If Value > 50 Then
                MyBase.Width = 50
            ElseIf Value < 20 Then
                MyBase.Width = 20
            Else
                MyBase.Width = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pages by the large step. A press below the thumb's top edge increments, and any other press
    ''' decrements; the thumb is then repositioned.
    ''' </summary>
    Private Sub VScrollBar_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If (e.Y > Me.btnMiddle.Location.Y) Then
            Me.Increment()
        Else
            Me.Decrement()
        End If
        Me.SetMidButtonLocation()
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Me.SmallDecrement()
        Me.SetMidButtonLocation()
    End Sub

    ''' <summary>
    ''' Grab offset inside the thumb. Move subtracts it so the thumb does not jump to put its corner
    ''' under the cursor.
    ''' </summary>
    Private Sub btnMiddle_Down(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseDown
        If e.Button = MouseButtons.Left Then
            intMidBtnLoc.Y = e.Y
            intMidBtnLoc.X = e.X
        End If
    End Sub

    Private Sub btnMiddle_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMiddle.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim i As Integer = intValue

            Dim gap As Integer
            ' The proposed top is the old top plus the drag delta, limited to the range from the
            ' up arrow's height to ScrollAreaRange. A height of 150 with 22-pixel arrows gives a
            ' range of 106, so a proposed 115 stops at 106.
            If (Me.btnMiddle.Location.Y + (e.Y - Me.intMidBtnLoc.Y) < Me.ScrollAreaRange) Then
                If (Me.btnMiddle.Location.Y + (e.Y - Me.intMidBtnLoc.Y) > Me.btnUp.Height) Then
                    gap = (Me.btnMiddle.Location.Y + (e.Y - Me.intMidBtnLoc.Y))
                Else
                    gap = Me.btnUp.Height
                End If
            Else
                gap = Me.ScrollAreaRange
            End If
            Me.btnMiddle.Location = New Point(0, gap)
            ' Maps the thumb's position to a value. With Height 150, 22-pixel arrows and a 22-pixel
            ' thumb the travel is 84, so top 64 gives 100 * (64 - 22) / 84 = 50.
            Me.intValue = Me.intMax * (gap - btnUp.Height) / ((Me.Height - Me.btnUp.Height - Me.btnDown.Height - Me.btnMiddle.Height))

            ' i holds the pre-drag value rounded to an integer. Hitting Minimum or Maximum reports
            ' First or Last. A higher value reports LargeIncrement, and an equal or lower one
            ' reports LargeDecrement.
            If intValue = intMin Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.First, _
                i, intValue, ScrollOrientation.VerticalScroll))
            ElseIf intValue = intMax Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.Last, _
                i, intValue, ScrollOrientation.VerticalScroll))
            ElseIf (intValue > i) Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, _
                    i, intValue, ScrollOrientation.VerticalScroll))
            Else
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, _
                i, intValue, ScrollOrientation.VerticalScroll))
            End If
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Me.SmallIncrement()
        Me.SetMidButtonLocation()
    End Sub

    Protected Overrides ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return (Me.Height - Me.btnUp.Height - Me.btnDown.Height)
        End Get
    End Property

    ''' <summary>
    ''' Reverses the drag mapping. Height 150, 22-pixel arrows and thumb, value 50 and Maximum 100
    ''' give 22 + 50 * 84 / 100 = 64.
    ''' </summary>
    Protected Overrides Sub SetMidButtonLocation()
        Me.btnMiddle.Location = New Point(0, Me.btnUp.Height + (Me.intValue * (Me.ScrollAreaRange - Me.btnMiddle.Height)) / Me.intMax)
    End Sub
End Class
