' Provides drawing helpers for graphs: enums naming marker and line styles, shared routines that
' draw markers, marker sets and polylines with a given pen, and instance overloads that use the
' pen the object holds. The polyline routines draw a one-point array as a 0.1-pixel stroke so it
' still shows, and the marked variant adds a marker at every vertex. GenerateThumbnail48 scales
' any image onto a 48 by 48 filled background.
Option Strict On

Imports GDI = System.Drawing

Partial Public Class GraphicUtilities
    Public Enum ETypeOfPoint
        Circle
        Cross
        UpTriangle
        DownTriangle
        LeftTriangle
        RightTriangle
        Rectangle
    End Enum

    Public Enum ETypeOfFilledPoint
        Circle
        UpTriangle
        DownTriangle
        LeftTriangle
        RightTriangle
        Rectangle
    End Enum

    Public Enum EOrientation
        Vertical
        Horizontal
        Custom
    End Enum

    Public Enum ETypeOfCutOff
        Top
        Middle
        Bottom
    End Enum

    Public Enum ETypeOfComplexLine
        Lines
        Rectangles
        CuttedRectangles
    End Enum

    ''' <summary>
    ''' Pen for the instance overloads; it is never Nothing, since both constructors set it and the
    ''' setter refuses Nothing.
    ''' </summary>
    Private intPen As GDI.Pen

    Public Sub New()
        intPen = New GDI.Pen(GDI.Color.Black)
    End Sub

    Public Sub New(ByVal UsedPen As GDI.Pen)
        Me.Pen = UsedPen
    End Sub

    Public Property Pen() As Drawing.Pen
        Get
            Return intPen
        End Get
        Set(ByVal Value As Drawing.Pen)
            If Value IsNot Nothing Then
                intPen = Value
            Else
                ' Nothing is refused with NullReferenceException, so New(Nothing) fails as well.
                Throw New NullReferenceException
            End If
        End Set
    End Property

    Public Function GenerateThumbnail48(ByVal masterImage As GDI.Image, ByVal BackColor As GDI.Color) As GDI.Image
        ' The background is filled first so that transparent parts of the source show BackColor;
        ' the image is then stretched to 48 by 48 with bicubic interpolation, whatever its aspect
        ' ratio. The caller owns the returned bitmap.
        Dim tmpImage As New GDI.Bitmap(48, 48, GDI.Imaging.PixelFormat.Format24bppRgb)
        Using myGraph As GDI.Graphics = GDI.Graphics.FromImage(tmpImage)
            Using bgBrush As New GDI.SolidBrush(BackColor)
                myGraph.FillRectangle(bgBrush, 0, 0, 48, 48)
            End Using
            myGraph.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            myGraph.DrawImage(masterImage, 0, 0, 48, 48)
        End Using
        Return tmpImage
    End Function

    Public Sub DrawPoint(ByVal g As GDI.Graphics, ByVal PointValue As GDI.PointF, ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        DrawPoint(g, Me.intPen, PointValue, TypeOfPoint, Width)
    End Sub
    Public Sub DrawPoints(ByVal g As GDI.Graphics, ByVal ArrP As GDI.PointF(), ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        DrawPoints(g, Me.intPen, ArrP, TypeOfPoint, Width)
    End Sub

    ''' <summary>
    ''' One marker Width wide centred on the point: Cross is an x, the triangles point the named way.
    ''' </summary>
    Public Shared Sub DrawPoint(ByVal g As GDI.Graphics, ByVal UsedPen As GDI.Pen, ByVal PointValue As GDI.PointF, ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        ' h is half the marker size, so every shape spans x-h to x+h; Width 5 at (10,10) gives a 5
        ' by 5 box starting at (7.5,7.5). Every ETypeOfPoint member has a case.
        Dim x As Single = PointValue.X, y As Single = PointValue.Y, h As Single = Width / 2
        Select Case TypeOfPoint
            Case ETypeOfPoint.Circle
                g.DrawEllipse(UsedPen, x - h, y - h, Width, Width)
            Case ETypeOfPoint.Cross
                g.DrawLine(UsedPen, x - h, y - h, x + h, y + h)
                g.DrawLine(UsedPen, x - h, y + h, x + h, y - h)
            Case ETypeOfPoint.Rectangle
                g.DrawRectangle(UsedPen, x - h, y - h, Width, Width)
            Case ETypeOfPoint.UpTriangle
                g.DrawPolygon(UsedPen, New GDI.PointF() {New GDI.PointF(x, y - h), New GDI.PointF(x + h, y + h), New GDI.PointF(x - h, y + h)})
            Case ETypeOfPoint.DownTriangle
                g.DrawPolygon(UsedPen, New GDI.PointF() {New GDI.PointF(x, y + h), New GDI.PointF(x + h, y - h), New GDI.PointF(x - h, y - h)})
            Case ETypeOfPoint.LeftTriangle
                g.DrawPolygon(UsedPen, New GDI.PointF() {New GDI.PointF(x - h, y), New GDI.PointF(x + h, y - h), New GDI.PointF(x + h, y + h)})
            Case ETypeOfPoint.RightTriangle
                g.DrawPolygon(UsedPen, New GDI.PointF() {New GDI.PointF(x + h, y), New GDI.PointF(x - h, y - h), New GDI.PointF(x - h, y + h)})
        End Select
    End Sub

    Public Shared Sub DrawPoints(ByVal g As GDI.Graphics, ByVal UsedPen As GDI.Pen, ByVal ArrP As GDI.PointF(), ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        For Each p As GDI.PointF In ArrP
            DrawPoint(g, UsedPen, p, TypeOfPoint, Width)
        Next
    End Sub

    ''' <summary>
    ''' Integer points widen to PointF for the single-marker routine.
    ''' </summary>
    Public Shared Sub DrawPoints(ByVal g As GDI.Graphics, ByVal UsedPen As GDI.Pen, ByVal ArrP As GDI.Point(), ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        For Each p As GDI.Point In ArrP
            DrawPoint(g, UsedPen, p, TypeOfPoint, Width)
        Next
    End Sub

    Public Shared Sub DrawLines(ByVal g As GDI.Graphics, ByVal UsedPen As GDI.Pen, ByVal ArrP As GDI.PointF())
        ' Graphics.DrawLines needs at least two points, so a lone point is drawn as a 0.1-pixel
        ' stroke instead; an empty array has upper bound -1 and fails at ArrP(0) with
        ' IndexOutOfRangeException.
        If ArrP.GetUpperBound(0) > 0 Then
            g.DrawLines(UsedPen, ArrP)
        Else
            g.DrawLine(UsedPen, ArrP(0).X, ArrP(0).Y, ArrP(0).X + 0.1F, ArrP(0).Y + 0.1F)
        End If
    End Sub

    Public Shared Sub DrawLines(ByVal g As GDI.Graphics, ByVal UsedPen As GDI.Pen, ByVal ArrP As GDI.PointF(), ByVal TypeOfPoint As ETypeOfPoint, ByVal Width As Single)
        If ArrP.GetUpperBound(0) > 0 Then
            g.DrawLines(UsedPen, ArrP)
        Else
            g.DrawLine(UsedPen, ArrP(0).X, ArrP(0).Y, ArrP(0).X + 0.1F, ArrP(0).Y + 0.1F)
        End If
        ' Markers are drawn after the line, so they sit on top of it.
        DrawPoints(g, UsedPen, ArrP, TypeOfPoint, Width)
    End Sub

End Class
