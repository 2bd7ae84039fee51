' Provides the base for rectangular graphic objects whose bounds live in a FrameBorders value.
' Each constructor hands its render target to GraphicObjectBase, whose constructor runs the
' Initialize override below. Only after that does the constructor store the screen rectangle, so
' the rectangle passed in replaces the one Initialize sets up. Colour and fill changes repaint
' only when the value actually changes.
Imports System.Drawing
Imports System.Windows.Forms
Public MustInherit Class GraphicBlockBase
    Inherits GraphicObjectBase

    Protected intFrameBorder As FrameBorders
    Protected intFilled As Boolean

    Public Sub New(ByVal ScreenRectangle As Rectangle)
        MyBase.New()
        intFrameBorder.ScreenRectangle = ScreenRectangle
    End Sub

    Public Sub New(ByVal ScreenRectangle As Rectangle, ByVal Gobj As GraphicObjectBase)
        MyBase.New(Gobj)
        intFrameBorder.ScreenRectangle = ScreenRectangle
    End Sub

    Public Sub New(ByVal ScreenRectangle As Rectangle, ByVal RenderControl As Control)
        MyBase.New(RenderControl)
        intFrameBorder.ScreenRectangle = ScreenRectangle
    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal RenderControl As Control)
        MyBase.New(RenderControl)
        intFrameBorder.ScreenRectangle = New Rectangle(x, y, width, height)
    End Sub

    Protected Overrides Sub Initialize()
        IsResizing = garviTor.EDirection.Unknown
        intSizeable = True
        intVisible = True

        ' Initialize runs from the base constructor, after intGraphics exists but before the
        ' constructor's own rectangle is stored.
        intFrameBorder = New FrameBorders(1, 1, 20, 10)
        intFrameBorder.Reset(1, 1, 1, 1)
        intGraphics.Pen.Color = Color.Brown
        intGraphics.Pen.Width = 1
        intGraphics.Brush.Color = Color.Yellow
    End Sub

    Public Overridable Property BackColor() As Color
        Get
            Return MyBase.intGraphics.Brush.Color
        End Get
        Set(ByVal Value As Color)
            ' The block repaints only when the colour really differs, so setting the same value
            ' costs no redraw.
            If MyBase.intGraphics.Brush.Color <> Value Then
                MyBase.intGraphics.Brush.Color = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Public Overridable Property ForeColor() As Color
        Get
            Return MyBase.intGraphics.Pen.Color
        End Get
        Set(ByVal Value As Color)
            If MyBase.intGraphics.Pen.Color <> Value Then
                MyBase.intGraphics.Pen.Color = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Public Overridable Property Filled() As Boolean
        Get
            Return intFilled
        End Get
        Set(ByVal Value As Boolean)
            If intFilled = Value Then Exit Property
            intFilled = Value
            Me.Refresh()
        End Set
    End Property

    Public Overrides Sub Move(ByVal Dx As Integer, ByVal Dy As Integer)
        ' A zero offset returns before any repaint. Otherwise the frame shifts by the deltas: a
        ' frame at (10,10) moved by 3 and -2 ends at (13,8).
        If Dx = 0 AndAlso Dy = 0 Then Exit Sub
        intFrameBorder.Location = New Point(intFrameBorder.X + Dx, intFrameBorder.Y + Dy)
        Refresh()
    End Sub

End Class
