' Draws an ellipse in the box that RectangleObject manages. It reuses that class's selection,
' dragging and Delete handling and changes only the defaults, the painting and the cloning.
Imports garviTor.Utiles

Public Class Ellipse
    Inherits RectangleObject

    Sub New(ByVal ScreenRectangle As System.Drawing.Rectangle)
        MyBase.new(ScreenRectangle)
    End Sub

    Sub New(ByVal ScreenRectangle As System.Drawing.Rectangle, ByVal RenderControl As Control)
        MyBase.new(ScreenRectangle, RenderControl)
    End Sub


    Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal RenderControl As Control)
        MyBase.New(x, y, width, height, RenderControl)
    End Sub

    ''' <summary>
    ''' Unlike RectangleObject, an ellipse starts not sizeable, with a tomato pen of width 1 and a
    ''' pale green brush.
    ''' </summary>
    Protected Overrides Sub Initialize()

        IsResizing = 0
        intSizeable = False
        intVisible = True
        intFrameBorder = New FrameBorders(1, 1, 30, 30)
        intFrameBorder.Reset(1, 1, 1, 1)
        intGraphics.Pen.Color = Color.Tomato
        intGraphics.Pen.Width = 1.0!
        intGraphics.Brush.Color = Color.PaleGreen

    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        If intVisible = True Then
            ' The fill uses ScreenRectangle while the outline uses DataRectangle, so the two
            ' shapes follow different rectangles of the frame border.
            If intFilled Then
                p.Graphics.FillEllipse(intGraphics.Brush, intFrameBorder.ScreenRectangle)
            End If
            p.Graphics.DrawEllipse(intGraphics.Pen, intFrameBorder.DataRectangle)

        End If

    End Sub

    Public Overrides Function Clone() As Object
        Dim c As Object
        ' The copy takes this ellipse's box and render control before CloneCommon runs.
        c = New Ellipse(ScreenRectangle, RenderControl)
        CloneCommon(c)
        Return c
    End Function

End Class
