' Horizontal scroll bar made of a left arrow, a draggable thumb (btnMiddle) and a right arrow.
' Arrow clicks take the small step and presses on the bar take the large step. A drag maps the
' thumb's pixel position straight to intValue. Each path raises Scroll and leaves the thumb where
' SetMidButtonLocation or the drag put it. intMidBtnLoc carries the grab point from the thumb's
' MouseDown to its MouseMove.
Imports System.Math

<System.ComponentModel.DesignTimeVisible(True)> Public Class HScrollBar

    Private intMidBtnLoc As Point

    ''' <summary>
    ''' Clamps the bar's thickness to 20–50 pixels, so 60 becomes 50 and 10 becomes 20.
    ''' </summary>
    Public Overloads Property Height() As Integer
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Integer)
            If Value > 50 Then
                MyBase.Height = 50
            ElseIf Value < 20 Then
                MyBase.Height = 20
            Else
                MyBase.Height = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pages by the large step. A press right of the thumb's left edge increments, and any other
    ''' press decrements; the thumb then moves to match.
    ''' </summary>
    Private Sub HScrollBar_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If (e.X > Me.btnMiddle.Location.X) Then
            Me.Increment()
        Else
            Me.Decrement()
        End If
        Me.SetMidButtonLocation()

    End Sub
    Private Sub btnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLeft.Click
        Me.SmallDecrement()
        Me.SetMidButtonLocation()
    End Sub

    ''' <summary>
    ''' Records where inside the thumb the left button went down, so later moves keep that offset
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
            ' The new left edge is the old edge plus the drag delta, held between the left arrow's
            ' width and ScrollAreaRange. A width of 152 with 22-pixel arrows gives a range of 108,
            ' so a proposed 120 stops at 108.
            If (Me.btnMiddle.Location.X + (e.X - Me.intMidBtnLoc.X) < Me.ScrollAreaRange) Then
                If (Me.btnMiddle.Location.X + (e.X - Me.intMidBtnLoc.X) > Me.btnLeft.Width) Then
                    gap = (Me.btnMiddle.Location.X + (e.X - Me.intMidBtnLoc.X))
                Else
                    gap = Me.btnLeft.Width
                End If
            Else
                gap = Me.ScrollAreaRange
            End If
            Me.btnMiddle.Location = New Point(gap, 0)
            ' With Width 152, 22-pixel arrows and a 22-pixel thumb the travel is 86, so a left edge
            ' of 65 gives 100 * (65 - 22) / 86 = 50.
            Me.intValue = Me.intMax * (gap - btnLeft.Width) / ((Me.Width - Me.btnLeft.Width - Me.btnRight.Width - Me.btnMiddle.Width))

            ' i is the value before the drag, rounded to a whole number. Reaching Minimum or
            ' Maximum reports First or Last. Otherwise a rise over i reports LargeIncrement, and
            ' anything else, including no change, reports LargeDecrement.
            If intValue = intMin Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.First, _
                i, intValue, ScrollOrientation.VerticalScroll))
            ElseIf intValue = intMax Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.Last, _
                i, intValue, ScrollOrientation.VerticalScroll))
            ElseIf intValue > i Then
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeIncrement, _
                i, intValue, ScrollOrientation.VerticalScroll))
            Else
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.LargeDecrement, _
                i, intValue, ScrollOrientation.VerticalScroll))
            End If
        End If
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRight.Click
        Me.SmallIncrement()
        Me.SetMidButtonLocation()
    End Sub

    Protected Overrides ReadOnly Property ScrollAreaRange() As Integer
        Get
            Return (Me.Width - Me.btnLeft.Width - Me.btnRight.Width)
        End Get
    End Property

    ''' <summary>
    ''' Inverse of the drag mapping. Width 152, 22-pixel arrows and thumb, value 50 and Maximum 100
    ''' give 22 + 50 * 86 / 100 = 65.
    ''' </summary>
    Protected Overrides Sub SetMidButtonLocation()
        Me.btnMiddle.Location = New Point(Me.btnLeft.Width + (Me.intValue * (Me.ScrollAreaRange - Me.btnMiddle.Width)) / Me.intMax, 0)
    End Sub
End Class
