' Draws a small filled square that can be selected, dragged and deleted. Location and Color
' repaint only when their value changes. Mouse-down on the square selects it and, unless it is
' locked, starts a move. Each mouse-move then shifts it by the step since the previous event, and
' mouse-up ends the move.
Imports garviTor

'An instance of this object represent a small Rectangle
Partial Public Class RectHandle : Inherits GraphicObjectBase

    ''' <summary>
    ''' Holds both position and size; Location and Move only ever change its position.
    ''' </summary>
    Protected intRectangle As System.Drawing.Rectangle

    ''' <summary>
    ''' The handle is a fixed 6 by 6 square; Clone copies only its location and colour.
    ''' </summary>
    Public Sub New(ByVal RenderControl As Control)
        MyBase.New(RenderControl)
        intRectangle.Size = New Size(6, 6)
    End Sub

    Public Overrides Property Location() As System.Drawing.Point
        Get

            Return intRectangle.Location

        End Get
        Set(ByVal Value As System.Drawing.Point)

            If Not intRectangle.Location = Value Then
                intRectangle.Location = Value
                Me.Refresh()
            End If

        End Set
    End Property

    Public Property Color() As Color
        Get
            Return intGraphics.Brush.Color
        End Get
        Set(ByVal value As Color)

            If Not intGraphics.Brush.Color = value Then

                intGraphics.Brush.Color = value
                Me.Refresh()

            End If

        End Set
    End Property

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        If intVisible = True Then

            ' Filled with the brush that Color sets, with no outline.
            p.Graphics.FillRectangle(intGraphics.Brush, intRectangle)

        End If

    End Sub

    Public Overrides Sub Move(ByVal Dx As Integer, ByVal Dy As Integer)

        intRectangle.Location = New Point(intRectangle.X + Dx, intRectangle.Y + Dy)
        Refresh()

    End Sub

    Protected Overrides Sub On_KeyDown(ByVal sender As Object, ByVal k As System.Windows.Forms.KeyEventArgs)

        If k.KeyCode = Keys.Delete And intIsSelected Then
            RaiseBeforeDeleted(Me, New EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' A click on the handle selects it and, unless it is locked, grabs it for dragging.
    ''' </summary>
    Protected Overrides Sub On_MouseDown(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        ' A miss leaves the selection as it is, unlike Line and RectangleObject, which can
        ' deselect on a miss.
        If intRectangle.Contains(m.X, m.Y) Then
            If Not intIsLocked Then IsMoving = True
            intIsSelected = True
            RaiseSelected(Me, New EventArgs())
        End If
        ' Recorded on every press, hit or not, so the first drag step is measured from the press
        ' point.
        MouseOldPos = m.Location
        RaiseOnMousedown(Me, m)

    End Sub

    Protected Overrides Sub On_MouseMove(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        If IsMoving Then
            Move(m.X - MouseOldPos.X, m.Y - MouseOldPos.Y)
        End If
        MouseOldPos = m.Location
        RaiseMouseMove(Me, m)

    End Sub

    Protected Overrides Sub On_MouseUp(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)

        ' Ends any drag; the cursor is not reset here.
        IsMoving = False
        IsResizing = 0

        RaiseMouseUp(Me, m)

    End Sub

    Public Overrides Function Clone() As Object
        Dim c As Object
        c = New RectHandle(RenderControl)
        CloneCommon(c)
        ' Besides what CloneCommon copies, the copy takes this handle's Sizeable flag and brush
        ' colour; its location is not set here.
        CType(c, RectHandle).Sizeable = Me.Sizeable
        CType(c, RectHandle).Color = Me.Color
        Return c
    End Function

End Class
