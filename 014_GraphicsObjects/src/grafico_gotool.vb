' Drawing helpers that work on a visor's screen coordinates, plus a mouse-aware tool base and a
' hit-testable outline. GraphicMathCls turns data points into screen points through the visor's
' Coordinate method, draws points, lines and tangent lines, and clamps tangent endpoints that fall
' far outside the screen. GraphicsToolWVisor subscribes to the render control's mouse and paint
' events and to the visor's ScaleChange, and moves those subscriptions when its visor is replaced.
' SuperPosicionUtility collects line segments between Start and End, widens them into a region,
' then hit-tests and fills that region.
Imports garviTor

''' <summary>
''' One pen, brush and font are shared by every drawing call, so colour and width set by one call
''' carry over to the next.
''' </summary>
Public Class GraphicMathCls : Implements IGraphicsShared
    Protected intPen As Pen
    Protected intBrush As Brush
    Protected intVisor As VisorBase
    Protected f As Font
    Protected g As Graphics
    Public Sub New(ByVal Visor As IVisorCoordinates)
        ' The constructor requires a VisorBase; any other IVisorCoordinates fails the cast with
        ' InvalidCastException.
        intVisor = CType(Visor, VisorBase)
        f = New Font("Arial", 10)
        intPen = New Pen(Color.Black)
        intBrush = New SolidBrush(Color.Black)
    End Sub
    Public Overridable Property SelectedObject() As IVisorCoordinates
        Get
            Return intVisor
        End Get
        Set(ByVal Value As IVisorCoordinates)
            intVisor = CType(Value, VisorBase)
        End Set
    End Property

    ''' <summary>
    ''' A screen Y counts as out of range below -Height or above 2 × Height of the visor's screen
    ''' rectangle.
    ''' </summary>
    Private Function CheckOverloads(ByVal p As PointF) As Boolean
        If p.Y > 2 * intVisor.ScreenRectangle.Height Then Return True
        If p.Y < -intVisor.ScreenRectangle.Height Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Moves p along the line from pPrevious until Y is inside [-H, 2H]. Example with H = 200,
    ''' pPrevious = (50,100), p = (100,500): slope 8, Y clamps to 400, X = (400-100)/8 + 50 = 87.5.
    ''' Equal X values give an infinite slope, so X ends up at pPrevious.X.
    ''' </summary>
    Private Sub CorrectOverloads(ByRef p As PointF, ByVal pPrevious As PointF)
        Dim Pend As Single = (p.Y - pPrevious.Y) / (p.X - pPrevious.X)
        If Pend <> 0 Then
            If p.Y > 2 * intVisor.ScreenRectangle.Height Then
                p.Y = 2 * intVisor.ScreenRectangle.Height
            ElseIf p.Y < -intVisor.ScreenRectangle.Height Then
                p.Y = -intVisor.ScreenRectangle.Height
            End If
            p.X = ((p.Y - pPrevious.Y) / Pend) + pPrevious.X
        Else
            If p.Y > 2 * intVisor.ScreenRectangle.Height Then
                p.Y = 2 * intVisor.ScreenRectangle.Height
            ElseIf p.Y < -intVisor.ScreenRectangle.Height Then
                p.Y = -intVisor.ScreenRectangle.Height
            End If

        End If
    End Sub
    ''' <summary>
    ''' Gets the two screen endpoints of the tangent, clamps one endpoint if only that one lies
    ''' outside a rectangle twice the screen size, then draws a 1-pixel line in the pen's current
    ''' colour.
    ''' </summary>
    Public Sub DrawTangent(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal Pend As Single, ByVal blnNoEnd As Boolean)
        Dim p1, p2 As PointF
        GetTangentCoordinates(x, y, Pend, p1, p2)
        ' This box spans -W..W and -H..H, which differs from the Y band used by CorrectOverloads.
        Dim visuRext As New RectangleF(-intVisor.ScreenRectangle.Width, -intVisor.ScreenRectangle.Height, 2 * intVisor.ScreenRectangle.Width, 2 * intVisor.ScreenRectangle.Height)
        If Not visuRext.Contains(p1) And Not visuRext.Contains(p2) Then
            If MessageManager.Send(Me, New MessageEventArgs("Sin terminar " & ToString, MessageEventArgs.EMessageType.Warning)) Then
                Stop
            End If
        Else
            ' The endpoint outside the box is clamped against the one inside it, so the slope of
            ' the drawn line is kept.
            If Not visuRext.Contains(p1) Then
                CorrectOverloads(p1, p2)
            ElseIf Not visuRext.Contains(p2) Then
                CorrectOverloads(p2, p1)
            End If
            intPen.Width = 1
            g.DrawLine(intPen, p1.X, p1.Y, p2.X, p2.Y)
        End If
    End Sub
    Public Sub DrawTangent(ByVal g As Graphics, ByVal p As PointF, ByVal Pend As Single, ByVal blnNoEnd As Boolean)
        DrawTangent(g, p.X, p.Y, Pend, blnNoEnd)
    End Sub
    ''' <summary>
    ''' Draws a 6-pixel circle centred on the screen point with a 2-pixel pen; the label is written
    ''' at the point in the shared black brush. The pen keeps ptColor afterwards.
    ''' </summary>
    Public Sub DrawPoint(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal Label As String, ByVal ptColor As Color)
        Dim p1 As PointF = intVisor.Coordinate(New PointF(x, y))
        intPen.Color = ptColor
        intPen.Width = 2
        g.DrawEllipse(intPen, p1.X - 3, p1.Y - 3, 6, 6)
        g.DrawString(Label, f, intBrush, p1.X, p1.Y)
    End Sub
    ''' <summary>
    ''' Parameters come in the order x1, x2, y1, y2, not as two points.
    ''' </summary>
    Public Sub DrawLine(ByVal g As Graphics, ByVal x1 As Single, ByVal x2 As Single, ByVal y1 As Single, ByVal y2 As Single)
        intPen.Width = 1
        Dim p1 As PointF = intVisor.Coordinate(New PointF(x1, y1))
        Dim p2 As PointF = intVisor.Coordinate(New PointF(x2, y2))
        g.DrawLine(intPen, p1.X, p1.Y, p2.X, p2.Y)
    End Sub

    Public Sub GetTangentCoordinates(ByVal p As PointF, ByVal Pend As Single, ByRef P1 As PointF, ByRef p2 As PointF)
        GetTangentCoordinates(p.X, p.Y, Pend, P1, p2)
    End Sub

    ''' <summary>
    ''' With a nonzero slope the tangent runs from (x, y) to where it meets the horizontal axis, at
    ''' x - y/Pend; on a logarithmic Y axis the baseline is y = 1 instead of 0. Example: x = 3, y =
    ''' 4, Pend = 2 gives the second point at (1, 0) before conversion to the screen.
    ''' </summary>
    Public Sub GetTangentCoordinates(ByVal x As Single, ByVal y As Single, ByVal Pend As Single, ByRef P1 As PointF, ByRef p2 As PointF)
        If Pend <> 0 Then
            P1 = intVisor.Coordinate(x, y)
            If intVisor.YIsLogaritmic Then
                p2 = intVisor.Coordinate(x - y / Pend, 1)
            Else
                p2 = intVisor.Coordinate(x - y / Pend, 0)
            End If
        Else
            P1 = intVisor.Coordinate(0, y)
            p2 = intVisor.Coordinate(x, y)
        End If
    End Sub
    Public Property Font() As Font Implements IGraphicsShared.Font
        Get
            Return f
        End Get
        Set(ByVal Value As Font)
            f = Value
        End Set
    End Property
    Public Property Pen() As Pen Implements IGraphicsShared.Pen
        Get
            Return intPen
        End Get
        Set(ByVal Value As Pen)
            intPen = Value
        End Set
    End Property
End Class

Partial Public MustInherit Class GraphicsToolWVisor : Implements IGraphics
    Protected WithEvents intRenderCtl As Control
    Protected WithEvents intVisor2D As Visor2DGoV

    Protected MustOverride Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    Protected MustOverride Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    Protected MustOverride Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs) Implements garviTor.IGraphicsBase.Redraw

    ''' <summary>
    ''' The visor must be a Visor2DGoV or the cast throws; handlers are attached to its render
    ''' control and to its ScaleChange event.
    ''' </summary>
    Public Sub New(ByVal Visor2D As IVisorBase)
        intRenderCtl = Visor2D.RenderControl
        intVisor2D = CType(Visor2D, Visor2DGoV)
        AddHandler intRenderCtl.MouseDown, AddressOf OnRenderControl_MouseDown
        AddHandler intRenderCtl.MouseUp, AddressOf OnRenderControl_MouseUp
        AddHandler intRenderCtl.MouseMove, AddressOf OnRenderControl_MouseMove
        AddHandler intRenderCtl.Paint, AddressOf Redraw
        AddHandler intVisor2D.ScaleChange, AddressOf OnVisorChange
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Overridable Property Visor() As IVisorBase
        Get
            Return intVisor2D
        End Get
        Set(ByVal Value As IVisorBase)
            ' Assigning the current visor on the same control, or Nothing, leaves the subscriptions
            ' untouched, so no handler is attached twice; a visor moved to another control (split
            ' view) is followed there.
            If Value Is intVisor2D AndAlso intRenderCtl Is intVisor2D.RenderControl Then Exit Property
            If Value Is Nothing Then Exit Property
            ' Handlers come off the old control and visor before the fields change, so the old
            ' control no longer calls this tool.
            If Not intVisor2D Is Nothing Then
                RemoveHandler intRenderCtl.MouseDown, AddressOf OnRenderControl_MouseDown
                RemoveHandler intRenderCtl.MouseUp, AddressOf OnRenderControl_MouseUp
                RemoveHandler intRenderCtl.MouseMove, AddressOf OnRenderControl_MouseMove
                RemoveHandler intRenderCtl.Paint, AddressOf Redraw
                RemoveHandler intVisor2D.ScaleChange, AddressOf OnVisorChange
            End If
            intVisor2D = CType(Value, Visor2DGoV)
            intRenderCtl = intVisor2D.RenderControl
            ' Called before the new handlers are attached, so the subclass updates its state for
            ' the new visor before any event from it arrives.
            OnVisorChange()
            AddHandler intRenderCtl.MouseDown, AddressOf OnRenderControl_MouseDown
            AddHandler intRenderCtl.MouseUp, AddressOf OnRenderControl_MouseUp
            AddHandler intRenderCtl.MouseMove, AddressOf OnRenderControl_MouseMove
            AddHandler intRenderCtl.Paint, AddressOf Redraw
            AddHandler intVisor2D.ScaleChange, AddressOf OnVisorChange
        End Set
    End Property

    Public ReadOnly Property DataRectangle() As Rectangle
        Get
            Return intVisor2D.DataRectangle
        End Get
    End Property

    Public Property ScreenRectangle() As Rectangle
        Get
            Return intVisor2D.ScreenRectangle
        End Get
        Set(ByVal Value As Rectangle)
            intVisor2D.ScreenRectangle = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty hook that subclasses override to react to a new visor or a scale change.
    ''' </summary>
    Protected Overridable Sub OnVisorChange()
    End Sub

    Protected Overridable Sub OnVisorChange(ByVal sender As Object, ByVal e As EventArgs)
        OnVisorChange()
    End Sub

    Public Overridable Sub Refresh() Implements garviTor.IGraphics.Refresh
        intRenderCtl.Refresh()
    End Sub

    Protected Sub OnSendMessage(ByVal sender As Object, ByVal S As MessageEventArgs)
        MessageManager.Send(sender, S)
    End Sub
End Class
''' <summary>
''' Class to control the drawing of a polygon.
''' SUPERPOSICION
''' </summary>
''' <remarks></remarks>
Public Class SuperPosicionUtility
    ''' <summary>
    ''' intPath gathers the raw segments; intRegion holds the widened outline built by End and is
    ''' what every hit test and Redraw use.
    ''' </summary>
    Private intPath As Drawing2D.GraphicsPath
    Private intPen As Pen
    Private intRegion As Region
    Private wasAdded As Boolean

    Public Sub New()
        intPen = New Pen(Color.Black, 7)
        intPath = New Drawing2D.GraphicsPath
    End Sub

    ''' <summary>
    ''' Only the path is reset; the region from the last End stays in use for hit tests and drawing
    ''' until End is called again after new segments.
    ''' </summary>
    Public Sub Clear()
        intPath.Reset()
        wasAdded = False
    End Sub

    Public Sub Start()
        Clear()
    End Sub

    ''' <summary>
    ''' Widening with the 7-pixel pen turns the lines into a filled band, so a point counts as a hit
    ''' within about 3.5 pixels of a segment. Without any Add since Clear, nothing changes.
    ''' </summary>
    Public Sub [End]()
        If wasAdded Then
            'make a wide path so that it appears as thick line
            intPath.Widen(intPen)

            If intRegion Is Nothing Then
                intRegion = New Region(intPath)
            Else
                intRegion.MakeEmpty()
                intRegion.Union(intPath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' GraphicsPath.AddLine appends to the current figure, so consecutive segments are joined into
    ''' one polyline.
    ''' </summary>
    Public Sub Add(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        intPath.AddLine(x1, y1, x2, y2)
        wasAdded = True
    End Sub


    Public Sub Add(ByVal p1 As Point, ByVal p2 As Point)
        Add(p1.X, p1.Y, p2.X, p2.Y)
    End Sub

    ''' <summary>
    ''' Each overload returns False until End has built a region at least once.
    ''' </summary>
    Public Function IntersectsWith(ByVal Point As PointF) As Boolean
        If intRegion Is Nothing Then Return False
        Return intRegion.IsVisible(Point)
    End Function

    Public Function IntersectsWith(ByVal Point As Point) As Boolean
        If intRegion Is Nothing Then Return False
        Return intRegion.IsVisible(Point)
    End Function
    Public Function IntersectsWith(ByVal x As Single, ByVal y As Single) As Boolean
        If intRegion Is Nothing Then Return False
        Return intRegion.IsVisible(x, y)
    End Function

    Public Function IntersectsWith(ByVal Rectangle As Rectangle) As Boolean
        If intRegion Is Nothing Then Return False
        Return intRegion.IsVisible(Rectangle)
    End Function

    Public Function IntersectsWith(ByVal Rectangle As RectangleF) As Boolean
        If intRegion Is Nothing Then Return False
        Return intRegion.IsVisible(Rectangle)
    End Function

    ''' <summary>
    ''' Fills the region in red during a paint event; nothing is drawn before the first region
    ''' exists.
    ''' </summary>
    Public Sub Redraw(ByVal sender As Object, ByVal e As PaintEventArgs)
        If intRegion Is Nothing Then Exit Sub
        e.Graphics.FillRegion(Brushes.Red, intRegion)
    End Sub
End Class
