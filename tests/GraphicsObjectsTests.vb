Imports System.Drawing
Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Parsing
Imports GraphicsObjects
Imports Xunit

' AutoSystemCalc shares its scan values between instances, like the parser its state.
<Collection("FunctionManager")>
Public Class GraphicsObjectsTests

    ' A panel whose mouse the test drives.
    Private Class MousePanel
        Inherits Panel
        Public Sub New()
            Size = New Size(400, 300)
        End Sub
        Public Sub Down(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseDown(New MouseEventArgs(b, 1, x, y, 0))
        End Sub
        Public Sub MoveTo(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.None)
            OnMouseMove(New MouseEventArgs(b, 0, x, y, 0))
        End Sub
        Public Sub Up(ByVal x As Integer, ByVal y As Integer, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseUp(New MouseEventArgs(b, 1, x, y, 0))
        End Sub
    End Class

    ' Mono's libgdiplus cannot widen a path (GdipWidenPath), so Line's hit test never hits
    ' there; this line takes every click as on it.
    Private Class GrabbedLine
        Inherits Line
        Public Sub New(ByVal Panel As Control)
            MyBase.New(Panel)
        End Sub
        Public Overrides Function Contains(ByVal X As Single, ByVal Y As Single) As Boolean
            Return True
        End Function
    End Class

    Private Class Near2
        Implements IEqualityComparer(Of Single)
        Public Overloads Function Equals(ByVal a As Single, ByVal b As Single) As Boolean Implements IEqualityComparer(Of Single).Equals
            Return System.Math.Abs(a - b) < 0.01
        End Function
        Public Overloads Function GetHashCode(ByVal a As Single) As Integer Implements IEqualityComparer(Of Single).GetHashCode
            Return 0
        End Function
    End Class

    Private Shared Function Lap(ByVal K As Double, ByVal ParamArray Sings() As Singularity) As LaplaceFunction
        Dim fn As New LaplaceFunction("A")
        fn.Real = K
        For Each s As Singularity In Sings
            fn.Add(s)
        Next
        Return fn
    End Function

    ' 100000 / ((1 + s/1000) * (1 + s/100000)).
    Private Shared Function Amplifier() As LaplaceFunction
        Return Lap(100000, New Singularity(New ComplexUndefinied(-1000, 0)), New Singularity(New ComplexUndefinied(-100000, 0)))
    End Function

    ' Plots Fn on the visor as the main window does, and returns the graph's points.
    Private Shared Function Plot(ByVal Visor As VisorXYAdvanced, ByVal Fn As ICalcU, ByVal Bode As Boolean, Optional ByVal Scan As MidRange.AdvancedSingleScanner = Nothing) As PointF()
        Dim SysC As New AutoSystemCalc(Fn)
        If Bode Then SysC.VariableIsReal = VariableMain.Real
        If Scan IsNot Nothing Then SysC.Scanner = Scan
        Visor.Add(SysC)
        SysC.Storage()
        Return CType(Visor.CurrentGoV.Lines(0), PointF())
    End Function

    Private Shared Sub Ranges(ByVal Visor As VisorXY, ByVal X0 As Single, ByVal X1 As Single, ByVal Y0 As Single, ByVal Y1 As Single)
        Assert.Equal(New Single() {X0, X1, Y0, Y1}, New Single() {Visor.XRange.Min, Visor.XRange.Max, Visor.YRange.Min, Visor.YRange.Max}, New Near2)
    End Sub

    ' The amplifier in Bode mode on a log x, dB y visor: every point sits where the axes
    ' place |A(j·x)| (100 dB flat, 97 dB at 1 kHz, then -20 dB/decade), from the left edge on.
    <Fact>
    Public Sub ModuleVisorMapsAFunctionWhereItsScaleSays()
        Dim Visor As New VisorXYAdvanced(New MousePanel)
        Visor.XRange = New RangeF(0.1, 1000000)
        Visor.YRange = New RangeF(0.01, 1000)
        Visor.XAxisProperties.AxisType = garviTor.EAxisType.Logarithmic
        Visor.YAxisProperties.AxisType = garviTor.EAxisType.Decibell
        Dim Scan As New MidRange.AdvancedSingleScanner(1000000, 0.1, 71)
        Scan.TypeOfStep = MidRange.AdvancedSingleScanner.TypeOfIncrement.Exponential
        Dim A As LaplaceFunction = Amplifier()
        Dim Pts As PointF() = Plot(Visor, A, True, Scan)
        Assert.Equal(Visor.DataRectangle.Left, Pts(0).X, 1)
        For Each p As PointF In Pts
            Dim Expected As Double = A.Calc(New ComplexUndefinied(0, Visor.SInvCalcX(p.X))).Module
            Assert.Equal(1, Visor.SInvCalcY(p.Y) / Expected, 3)
        Next
        ' After the graph is removed, joining the current graph makes a new one.
        Visor.Remove(0)
        Visor.Add(New AutoSystemCalc(A), Visor2DGoV.GovCreation.Replace)
        Assert.Equal(1, Visor.GraphCount)
        ' Without a control of its own, the visor draws on a panel of its own.
        Assert.NotNull(New VisorXYAdvanced().RenderControl)
    End Sub

    ' The module axis switched from dB to Linear in its properties: the amplifier at DC
    ' still reads 100000, its point moved to the linear place.
    <Fact>
    Public Sub ModuleAxisFromDecibelToLinear()
        Dim Visor As New VisorXYAdvanced(New MousePanel)
        Visor.AutoScale = False
        Visor.YRange = New RangeF(0.01, 1000000)
        Visor.YAxisProperties.AxisType = garviTor.EAxisType.Decibell
        Dim Pts As PointF() = Plot(Visor, Amplifier(), True)
        Assert.Equal(100000, Visor.SInvCalcY(Pts(Pts.Length \ 2).Y), 0)
        Visor.YAxisProperties.AxisType = garviTor.EAxisType.Linear
        Pts = CType(Visor.CurrentGoV.Lines(0), PointF())
        Assert.Equal(100000, Visor.SInvCalcY(Pts(Pts.Length \ 2).Y), 0)
    End Sub

    ' A dB or log axis needs a positive range; over -12..12 the change is refused with an error.
    <Fact>
    Public Sub DecibelAxisRefusedOverNonPositiveRange()
        Dim Visor As New VisorXYAdvanced(New MousePanel)
        Visor.YRange = New RangeF(-12, 12)
        Dim Errors As Integer
        Dim handler As garviTor.MessageManager.SendMessageEventHandler = _
            Sub(s, e) If e.MessageType = garviTor.MessageEventArgs.EMessageType.Error Then Errors += 1
        AddHandler garviTor.MessageManager.SendMessage, handler
        Try
            Visor.YAxisProperties.AxisType = garviTor.EAxisType.Decibell
        Finally
            RemoveHandler garviTor.MessageManager.SendMessage, handler
        End Try
        Assert.Equal(1, Errors)
        Assert.Equal(garviTor.EAxisType.Linear, Visor.YAxisProperties.AxisType)
    End Sub

    ' Poles are drawn as crosses and zeros as circles where the plane's axes place them.
    <Fact>
    Public Sub ComplexPlaneShowsPolesAndZeros()
        Dim Visor As New VisorComplexPlain(New MousePanel)
        Visor.XRange = New RangeF(-20, 20)
        Visor.YRange = New RangeF(-20, 20)
        Visor.Add(Lap(10, New Singularity(New ComplexUndefinied(-10, 5)), New Singularity(New ComplexUndefinied(5, -5), 1, False)))
        Visor.CurrentGoV.VariableIsReal = VariableMain.Real
        Dim Bmp As Bitmap = CType(Visor.GetPreviewImage(), Bitmap)
        Dim Pole As PointF = Visor.Coordinate(-10, 5), Zero As PointF = Visor.Coordinate(5, -5)
        Dim Ink As Integer = Visor.CurrentGoV.Pen.Color.ToArgb
        Dim At As Func(Of PointF, Single, Boolean) = Function(p, dx) Bmp.GetPixel(CInt(p.X + dx), CInt(p.Y)).ToArgb = Ink
        Assert.True(At(Pole, 0) And Not At(Pole, 3))
        Assert.True(At(Zero, 3) And At(Zero, -3) And Not At(Zero, 0))
    End Sub

    ' A conjugated pair is marked twice; a zero turned into a pole leaves no circle.
    <Fact>
    Public Sub ComplexPlaneMarksFollowTheFunction()
        Dim Visor As New VisorComplexPlain(New MousePanel)
        Visor.XRange = New RangeF(-20, 20)
        Visor.YRange = New RangeF(-20, 20)
        Dim Zero As New Singularity(New ComplexUndefinied(-8, 0), 1, False)
        Dim Pair As New Singularity(New ComplexUndefinied(-10, 5)), Conj As New Singularity
        Conj.Conjugate = Pair
        Visor.Add(Lap(10, Zero, Pair))
        Zero.SingularitieType = SingType.Polo
        Dim Bmp As Bitmap = CType(Visor.GetPreviewImage(), Bitmap)
        Dim Ink As Integer = Visor.CurrentGoV.Pen.Color.ToArgb
        Dim At As Func(Of PointF, Single, Boolean) = Function(p, dx) Bmp.GetPixel(CInt(p.X + dx), CInt(p.Y)).ToArgb = Ink
        Assert.True(At(Visor.Coordinate(-10, -5), 0))
        Assert.True(At(Visor.Coordinate(-8, 0), 0) And Not At(Visor.Coordinate(-8, 0), 3))
    End Sub

    ' A serial graph keeps each sample that comes in.
    <Fact>
    Public Sub SerialGraphKeepsEachSample()
        Dim Visor As New VisorXYAdvanced(New MousePanel)
        Visor.XRange = New RangeF(0, 4)
        Visor.YRange = New RangeF(0, 3)
        Dim G As New GraphOfVisorSerial(Visor, New Pen(Color.Red), IMidRange.SubGraphType.Module)
        Dim S As New MidRange.SerialSystemCalc(Nothing)
        G.Add(S)
        For Each v As Single In {0.5!, 1.5!, 2.5!}
            S.In(v)
        Next
        Dim Xs = CType(G.Lines.Last(), PointF()).Select(Function(p) p.X).Distinct()
        Assert.Equal(3, Xs.Count())
    End Sub

    ' Zoom by a factor at a point, pan, zoom to two corners, to a rectangle; Back undoes
    ' the last of these; Full and Full Y fit the plotted graph, and do nothing without one.
    <Fact>
    Public Sub ZoomsChangeRangesAndBackRestores()
        Dim Visor As New VisorXYAdvanced(New MousePanel)
        Visor.XRange = New RangeF(-10, 10)
        Visor.YRange = New RangeF(0, 100)
        Visor.Zoom(1.3!, New PointF(0, 50))
        Ranges(Visor, -7.69, 7.69, 11.54, 88.46)
        Visor.Zoom(IMidRange.EZoomType.Back)
        Ranges(Visor, -10, 10, 0, 100)
        Visor.Pan(New PointF(5, 50))
        Ranges(Visor, -5, 15, 0, 100)
        Visor.Zoom(New PointF(2, 10), New PointF(4, 20))
        Ranges(Visor, 2, 4, 10, 20)
        Visor.Zoom(New RectangleF(3, 0, 1, 5))
        Ranges(Visor, 3, 4, 0, 5)
        Visor.Zoom(IMidRange.EZoomType.Back)
        Ranges(Visor, 2, 4, 10, 20)
        Visor.Zoom(IMidRange.EZoomType.Full)
        Ranges(Visor, 2, 4, 10, 20)
        Plot(Visor, FunctionManager.Add("z^2", ""), False)
        Visor.Zoom(New PointF(2, 10), New PointF(4, 20))
        Visor.Zoom(IMidRange.EZoomType.FullY)
        Ranges(Visor, 2, 4, 0, 100)
        Visor.Zoom(IMidRange.EZoomType.Full)
        Assert.Equal(-10, Visor.XRange.Min, 2)
        ' A diagonal pan moves Y as the plain pan of its vertical part does.
        For Each Pair As garviTor.EDirection() In {New garviTor.EDirection() {garviTor.EDirection.Down, garviTor.EDirection.DownLeft},
                                                   New garviTor.EDirection() {garviTor.EDirection.Up, garviTor.EDirection.UpRight}}
            Dim Y(1) As Single
            For i As Integer = 0 To 1
                Visor.XRange = New RangeF(-10, 10)
                Visor.YRange = New RangeF(10, 110)
                Visor.Pan(Pair(i))
                Y(i) = Visor.YRange.Center
            Next
            Assert.NotEqual(60, Y(0), 2)
            Assert.Equal(Y(0), Y(1), 2)
        Next
    End Sub

    ' Click (10,10), move to (60,40): the preview runs along X, then Y; a click fixes both
    ' legs, a right click ends the wire and raises LineCreated. Unarmed, clicks do nothing.
    <Fact>
    Public Sub LineCreatorBuildsAnOrthogonalWire()
        Dim Panel As New MousePanel
        Dim Creator As New LineCreator(Panel)
        Dim Wire As New PoliLine(Panel)
        Dim Created As Integer
        AddHandler Creator.LineCreated, Sub(s, e) Created += 1
        Assert.Throws(Of NullReferenceException)(Sub() Creator.Construct(Nothing))
        Panel.Down(30, 30)
        Creator.Construct(Wire)
        Panel.Up(30, 30, MouseButtons.Right)
        Assert.Equal(0, Wire.Count + Created)
        Panel.Down(10, 10)
        Panel.MoveTo(60, 40)
        Dim Bmp As New Bitmap(100, 100)
        Wire.Redraw(Panel, New PaintEventArgs(Graphics.FromImage(Bmp), New Rectangle(0, 0, 100, 100)))
        Dim Ink As Integer = Wire.Color.ToArgb
        Assert.True(Bmp.GetPixel(35, 10).ToArgb = Ink And Bmp.GetPixel(60, 25).ToArgb = Ink And Bmp.GetPixel(35, 25).ToArgb <> Ink)
        Panel.Down(60, 40)
        Assert.Equal(0, Created)
        Panel.Down(70, 70, MouseButtons.Right)
        Panel.Up(70, 70, MouseButtons.Right)
        Assert.Equal(1, Created)
        Assert.Equal(New Point() {New Point(10, 10), New Point(60, 10), New Point(60, 40)}, Wire.Points)
    End Sub

    ' Line, Rectangle and Ellipse are selected by a click and follow a left drag by its
    ' step; a locked one is selected but stays.
    <Theory>
    <InlineData(0, False)> <InlineData(1, False)> <InlineData(2, False)>
    <InlineData(0, True)> <InlineData(1, True)> <InlineData(2, True)>
    Public Sub ObjectsMoveWhenDraggedUnlessLocked(ByVal Kind As Integer, ByVal Locked As Boolean)
        Dim Panel As New MousePanel
        Dim Obj As GraphicObjectBase
        If Kind = 0 Then
            Dim L As New GrabbedLine(Panel)
            L.Add(New Point(20, 20))
            L.Add(New Point(80, 20))
            Obj = L
        ElseIf Kind = 1 Then
            Obj = New RectangleObject(New Rectangle(20, 10, 60, 30), Panel)
        Else
            Obj = New Ellipse(20, 10, 60, 30, Panel)
        End If
        Dim Selected As Integer
        AddHandler Obj.Selected, Sub(s, e) Selected += 1
        Obj.Locked = Locked
        Dim Start As Point = Obj.Location
        Panel.MoveTo(50, 20)
        Panel.Down(50, 20)
        Panel.MoveTo(60, 40, MouseButtons.Left)
        Panel.Up(60, 40)
        Assert.Equal(1, Selected)
        Assert.Equal(If(Locked, Start, New Point(Start.X + 10, Start.Y + 20)), Obj.Location)
    End Sub
End Class
