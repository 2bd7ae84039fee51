Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.TopLevel.Parsing
Imports garviTor
Imports GraphicsObjects
Imports GraphicsUtilities
Imports MidRange
Imports Xunit

Public Class GraphicsUtilitiesTests

    ' The visor's render control; Down/Move/Up play the user's mouse on it.
    Private Class MousePanel
        Inherits Panel
        Public Sub Down(ByVal p As Point, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseDown(New MouseEventArgs(b, 1, p.X, p.Y, 0))
        End Sub
        Public Sub Move(ByVal p As Point, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseMove(New MouseEventArgs(b, 0, p.X, p.Y, 0))
        End Sub
        Public Sub Up(ByVal p As Point, Optional ByVal b As MouseButtons = MouseButtons.Left)
            OnMouseUp(New MouseEventArgs(b, 1, p.X, p.Y, 0))
        End Sub
        Public Sub Key(ByVal k As Keys)
            OnKeyDown(New KeyEventArgs(k))
        End Sub
    End Class

    Private ReadOnly Pnl As New MousePanel With {.Size = New Size(400, 300)}
    Private ReadOnly Bars As New ToolStripContainer
    Private ReadOnly Visor As VisorXYAdvanced

    Public Sub New()
        Visor = New VisorXYAdvanced(Pnl)
        Visor.XRange = New RangeF(-10, 10)
        Visor.YRange = New RangeF(-12, 12)
    End Sub

    ' A function plotted as the program does it: Linear mode, 128 points on -10..10, its module shown.
    Private Function Plot(ByVal Expresion As String) As AutoSystemCalc
        Dim Sys As New AutoSystemCalc(FunctionManager.Add(Expresion))
        Sys.VariableIsReal = VariableMain.Imaginary
        Sys.Scanner = New AdvancedSingleScanner(10, -10, 128)
        Visor.Add(Sys)
        CType(Visor.CurrentGoV, GraphOfVisorComplexS).Show = EGraphShowOne.Module
        Sys.Storage()
        Return Sys
    End Function

    Private Function Px(ByVal x As Single, ByVal y As Single) As Point
        Return New Point(CInt(Visor.SCalcX(x)), CInt(Visor.SCalcY(y)))
    End Function

    Private Function Item(ByVal Tip As String) As ToolStripItem
        Return BandItem(Bars, Tip)
    End Function

    ' A band item as the user sees it: by tooltip, or by text inside a drop-down.
    Friend Shared Function BandItem(ByVal Bars As ToolStripContainer, ByVal Tip As String) As ToolStripItem
        ' The newest band first, where several bars share the container.
        For b As Integer = Bars.TopToolStripPanel.Controls.Count - 1 To 0 Step -1
            For Each I As ToolStripItem In CType(Bars.TopToolStripPanel.Controls(b), ToolStrip).Items
                If I.ToolTipText = Tip OrElse I.Text = Tip Then Return I
                If TypeOf I Is ToolStripDropDownItem Then
                    For Each D As ToolStripItem In CType(I, ToolStripDropDownItem).DropDownItems
                        If D.Text = Tip Then Return D
                    Next
                End If
            Next
        Next
        Throw New ArgumentException(Tip)
    End Function

    Private Shared Sub InRange(ByVal Min As Single, ByVal Max As Single, ByVal R As RangeF, Optional ByVal Tol As Single = 0.2F)
        Assert.True(Math.Abs(R.Min - Min) <= Tol AndAlso Math.Abs(R.Max - Max) <= Tol, "expected " & Min & ".." & Max & ", got " & R.ToString)
    End Sub

    Friend Shared Sub Near(ByVal Expected As Double, ByVal Actual As Double, ByVal Tol As Double)
        Assert.InRange(Actual, Expected - Tol, Expected + Tol)
    End Sub

    ' Full Y fits y, Full fits x and y to the graph, Previous undoes the last zoom or fit;
    ' with no earlier view kept it leaves the view.
    <Fact>
    Public Sub FullYFullAndPreviousFitTheGraph()
        Dim Bar As New ZoomToolStrip(Visor, Bars)
        Item("Zoom to previous area").PerformClick()
        InRange(-10, 10, Visor.XRange)
        InRange(-12, 12, Visor.YRange)
        Plot("x/2")
        Visor.XRange = New RangeF(-2, 2)
        Visor.YRange = New RangeF(-50, 50)
        Item("Zoom to full Y axis scale").PerformClick()
        InRange(0, 5, Visor.YRange)
        InRange(-2, 2, Visor.XRange)
        Item("Zoom to full X and Y axis scale").PerformClick()
        InRange(-10, 10, Visor.XRange)
        Item("Zoom in to selected point").PerformClick()
        Pnl.Down(Px(0, 2))
        Item("Zoom to previous area").PerformClick()
        InRange(-10, 10, Visor.XRange)
        InRange(0, 5, Visor.YRange)
        Visor.XRange = New RangeF(-5, 5)
        Visor.YRange = New RangeF(-2, 2)
        Item("Zoom to full X and Y axis scale").PerformClick()
        Item("Zoom to previous area").PerformClick()
        InRange(-5, 5, Visor.XRange)
        InRange(-2, 2, Visor.YRange)
    End Sub

    ' Zoom in / out at a click, area drag and free pan change the visor's ranges.
    <Fact>
    Public Sub ZoomModesFollowTheMouse()
        Dim Bar As New ZoomToolStrip(Visor, Bars)
        Item("Zoom in to selected point").PerformClick()
        Pnl.Down(Px(0, 0))
        InRange(-7.69F, 7.69F, Visor.XRange)

        Visor.XRange = New RangeF(-10, 10)
        Item("Zoom out from selected point").PerformClick()
        Pnl.Down(Px(0, 0))
        InRange(-13, 13, Visor.XRange)

        Visor.XRange = New RangeF(-10, 10)
        Item("Zoom selected Area").PerformClick()
        Pnl.Down(Px(2, 6))
        Pnl.Move(Px(4, -6))
        Pnl.Up(Px(4, -6))
        InRange(2, 4, Visor.XRange)
        InRange(-6, 6, Visor.YRange)

        Visor.XRange = New RangeF(-10, 10)
        Item("Free Pan").PerformClick()
        Pnl.Down(Px(0, 0))
        Pnl.Move(Px(5, 0))
        InRange(-15, 5, Visor.XRange)

        Click(Item("Zoom selected Area"))
        Assert.Equal(Cursors.Cross, Pnl.Cursor)
        Click(Item("Zoom selected Area"))
        Assert.Equal(Cursors.Default, Pnl.Cursor)
    End Sub

    ' A mouse click on a band item: move, press and release at its centre.
    Private Shared Sub Click(ByVal I As ToolStripItem)
        I.Owner.PerformLayout()
        Dim c As New Point(I.Bounds.X + I.Bounds.Width \ 2, I.Bounds.Y + I.Bounds.Height \ 2)
        For Each m As String In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
            GetType(ToolStrip).GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(I.Owner, New Object() {New MouseEventArgs(MouseButtons.Left, 1, c.X, c.Y, 0)})
        Next
    End Sub

    ' "min;max" + Enter in the X or Y box sets the range; zooms write the range back.
    <Fact>
    Public Sub TypedRangesSetTheVisor()
        Dim Bar As New ZoomToolStrip(Visor, Bars)
        Dim X As ToolStripComboBox = CType(Item("X Range"), ToolStripComboBox)
        Dim Y As ToolStripComboBox = CType(Item("Y Range"), ToolStripComboBox)
        Enter(X, "-5;5")
        InRange(-5, 5, Visor.XRange)
        Enter(Y, "1k;10k")
        InRange(1000, 10000, Visor.YRange)
        Item("Zoom in to selected point").PerformClick()
        Pnl.Down(Px(0, 5000))
        Assert.Equal(Visor.XRange.ToString(True), X.Text)
    End Sub

    ' Text that is no range is ignored; the history keeps the last six entries.
    <Fact>
    Public Sub BadRangeIgnoredAndSixKept()
        Dim Bar As New ZoomToolStrip(Visor, Bars)
        Dim X As ToolStripComboBox = CType(Item("X Range"), ToolStripComboBox)
        Enter(X, "5")
        Enter(X, "x;y")
        InRange(-10, 10, Visor.XRange)
        Assert.Equal(0, X.Items.Count)
        For i As Integer = 1 To 7
            Enter(X, "0;" & i)
        Next
        Assert.Equal(6, X.Items.Count)
        Assert.Equal("0;2", X.Items(0))
    End Sub

    Private Shared Sub Enter(ByVal Box As ToolStripComboBox, ByVal Text As String)
        Box.Text = Text
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(Box.ComboBox, New Object() {New KeyEventArgs(Keys.Enter)})
    End Sub

    ' Two cursors on sin(x); a click at 1.571 reads 1.000 from the curve; after a zoom the
    ' mark stands at its values on the curve.
    <Fact>
    Public Sub CursorsReadThePlottedFunction()
        Plot("sin(x)")
        Dim Bar As New CursorToolStripBar(Visor, Bars)
        Bar.SelectedGoV = Visor.CurrentGoV
        Item("Add new Cursors").PerformClick()
        Assert.Equal(2, Bar.Cursors.Count)
        Pnl.Down(Px(CSng(Math.PI / 2), Visor.YRange.Center))
        Pnl.Down(Px(-CSng(Math.PI / 2), Visor.YRange.Center), MouseButtons.Right)
        Dim P As CursorsProperties = CType(Bar.CursorProperties, CursorsProperties)
        Near(Math.PI / 2, P.X1, 0.05)
        Near(1, P.Y1, 0.005)
        Near(1, P.Y2, 0.005)
        Near(-Math.PI, P.DeltaX, 0.1)
        ' With the small step checked, the arrow key moves cursor 1 by one pixel.
        Dim Before As Integer = Bar.SelectedLeftCursor.Location.X
        Item("Select Cursor Step").PerformClick()
        Pnl.Key(Keys.Right)
        Assert.Equal(Before + 1, Bar.SelectedLeftCursor.Location.X)
        Visor.Zoom(New RectangleF(0, -2, 4, 4))
        Dim Mark As Point = Bar.SelectedLeftCursor.Location, OnCurve As PointF = Visor.Coordinate(P.X1, P.Y1)
        Near(OnCurve.X, Mark.X, 1)
        Near(OnCurve.Y, Mark.Y, 1)
    End Sub

    ' The derivative cursor on x^2 at x = 2 draws a line of slope 4 through (2, 4), also after
    ' a zoom.
    <Fact>
    Public Sub DerivativeLineHasTheSlope()
        Plot("x^2")
        Dim Bar As New CursorToolStripBar(Visor, Bars)
        Bar.SelectedGoV = Visor.CurrentGoV
        Item("Enable/Disable Cursors").PerformClick()
        Item("Show Derivade Cursor").PerformClick()
        Pnl.Down(Px(2, Visor.YRange.Center))
        ' The tangent runs from the curve's point to where it meets y = 0: (2, 4) and (1, 0).
        Dim x As Single = Visor.Cursor1Position.X
        For Each Zoomed As Boolean In {False, True}
            If Zoomed Then Visor.Zoom(1.3!, New PointF(0, 0))
            Dim A As PointF = Field(Of PointF)(Bar, "PA1")
            Dim B As PointF = Field(Of PointF)(Bar, "PA2")
            Near(Visor.Coordinate(x, x * x).Y, A.Y, 0.5)
            Near(Visor.Coordinate(x / 2, 0).X, B.X, 0.5)
        Next
    End Sub

    Private Shared Function Field(Of T)(ByVal o As Object, ByVal Name As String) As T
        Return CType(o.GetType.GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o), T)
    End Function

    Private Function RootBar(ByVal Expresion As String) As FindRootToolStripBar
        Dim Bar As New FindRootToolStripBar(Visor, Bars)
        Bar.TemporalSelectedCalcObject = FunctionManager.Add(Expresion)
        Item("Add Selected Function").PerformClick()
        Return Bar
    End Function

    ' 2*x-3 on -10..10: each method finds 1.5 and tells so.
    <Fact>
    Public Sub EachMethodFindsTheRoot()
        Dim Bar As FindRootToolStripBar = RootBar("2*x-3")
        For Each Method As String In {"Bisection", "False Position", "Secant Method", "Ridders Method", "Newton Raphson"}
            Dim Msg As List(Of String) = MathUtilitiesTests.Messages(Sub() Item(Method).PerformClick()).Select(Function(m) m.Message).ToList()
            Assert.True(Bar.RootFinderObject.RootFounded, Method)
            Near(1.5, Bar.RootFinderObject.RootValue, 0.005)
            Assert.Contains("Root Found at x = " & CStr(Bar.RootFinderObject.RootValue), Msg)
        Next
        Bar = RootBar("2*x-3")
        Item("Find Root").PerformClick()
        Assert.True(CType(Item("False Position"), ToolStripMenuItem).Checked)
        Assert.True(Bar.RootFinderObject.RootFounded)
        Near(1.5, Bar.RootFinderObject.RootValue, 0.005)
    End Sub

    ' x^2+1 has no real root.
    <Fact>
    Public Sub NoRootIsNotFound()
        Dim Bar As FindRootToolStripBar = RootBar("x^2+1")
        Item("Bisection").PerformClick()
        Assert.False(Bar.RootFinderObject.RootFounded)
    End Sub

    ' Hidden, the region takes no drag; shown, dragging moves and resizes the search range;
    ' Adjust takes the visor's.
    <Fact>
    Public Sub RegionDragSetsTheRange()
        Dim Bar As FindRootToolStripBar = RootBar("2*x-3")
        Pnl.Down(Px(0, 0))
        Pnl.Move(Px(2.5F, 0))
        Pnl.Up(Px(2.5F, 0))
        InRange(-10, 10, Bar.RootFinderObject.Range)
        Item("Show/Hide Find Region").PerformClick()
        Pnl.Down(Px(0, 0))
        Pnl.Move(Px(2.5F, 0))
        Pnl.Up(Px(2.5F, 0))
        InRange(-7.5F, 12.5F, Bar.RootFinderObject.Range)
        Dim L As Point = Px(-7.5F, 0) + New Size(10, 0)
        Pnl.Down(L)
        Pnl.Move(L + New Size(CInt(Visor.SCalcX(5) - Visor.SCalcX(0)), 0))
        Pnl.Up(L)
        InRange(-2.5F, 7.5F, Bar.RootFinderObject.Range)
        Visor.XRange = New RangeF(-3, 7)
        Item("Adjust to Visor Limit").PerformClick()
        InRange(-3, 7, Bar.RootFinderObject.Range)
    End Sub

    ' Step by step, one iteration per push of the Run button.
    <Fact>
    Public Sub StepByStepWaitsForEachPush()
        Dim Bar As FindRootToolStripBar = RootBar("2*x-3")
        Item("Enable Step by Step Root Find").PerformClick()
        Dim Pushes As Integer
        Dim T As New Timer With {.Interval = 5}
        AddHandler T.Tick, Sub()
                               Pushes += 1
                               Item("Push to Next Step").PerformClick()
                           End Sub
        T.Start()
        Item("Bisection").PerformClick()
        T.Stop()
        Assert.True(Bar.RootFinderObject.RootFounded)
        Near(1.5, Bar.RootFinderObject.RootValue, 0.005)
        Assert.InRange(Bar.RootFinderObject.Iterations + 1, 2, Pushes)
    End Sub

    ' Bracket In on x^2-3 finds both sign changes; Bracket Out widens to hold the root of x-30.
    <Fact>
    Public Sub BracketsInAndOut()
        Dim Bar As FindRootToolStripBar = RootBar("x^2-3")
        Item("Bracket In").PerformClick()
        Dim K As RangeF() = Bar.RootFinderObject.KnownRanges
        Assert.Equal(2, K.Length)
        InRange(-2, -1.6F, K(0), 0.01F)
        InRange(1.6F, 2, K(1), 0.01F)
        Bar = RootBar("x-30")
        Item("Bracket Out").PerformClick()
        Assert.True(Bar.RootFinderObject.Range.Contains(30))
    End Sub

    Private Function FFTBar(ByVal Sys As AutoSystemCalc, ByVal Lower As VisorXYAdvanced) As FFTToolStripBar
        Dim Bar As New FFTToolStripBar(Lower, Bars)
        Bar.TimeVisor = Visor
        Bar.SelectedSystem = Sys
        Bar.SelectedFunction = CType(Sys.Function, FunctionBase)
        Item("Module").PerformClick()
        Return Bar
    End Function

    ' The module spectrum of sin(2*pi*x) on -10..10 peaks at harmonic 20; unchecking
    ' Module hides its curve; Remove drops the function and its curve; Analize then only tells.
    <Fact>
    Public Sub SpectrumOfAPlottedSine()
        Dim Lower As New VisorXYAdvanced(New Panel With {.Size = New Size(400, 300)})
        Dim Bar As FFTToolStripBar = FFTBar(Plot("sin(2*pi*x)"), Lower)
        Assert.Equal(1, Lower.GraphCount)
        Assert.Equal("Module Components", Lower.CurrentGoV.Name)
        Dim Data As PointC() = CType(Bar.Items(0).FFTSystems(0).Data, PointC())
        Dim Peak As Integer = 0
        For i As Integer = 1 To Data.Length \ 2
            If Data(i).Module > Data(Peak).Module Then Peak = i
        Next
        Assert.Equal(20, Peak)
        Item("Module").PerformClick()
        Assert.False(Bar.Items(0).Graphics(0).Visible)
        Item("Remove selected Function from FFT analisys").PerformClick()
        Assert.False(Bar.Contains(Bar.SelectedFunction))
        Assert.Equal(0, Lower.GraphCount)
        Dim Msg = MathUtilitiesTests.Messages(Sub() Item("Analize selected Function from FFT analisys - Show armonics y Time Domain").PerformClick())
        Assert.Equal(MessageEventArgs.EMessageType.Information, Msg.Single().MessageType)
    End Sub

    ' Analize plots the series in time over the time visor's x range; with 5 harmonics
    ' the next Analize rewrites it with 4 sine terms.
    <Fact>
    Public Sub AnalizeRebuildsTheSeriesInTime()
        Dim Bar As FFTToolStripBar = FFTBar(Plot("sin(2*pi*x)"), New VisorXYAdvanced(New Panel With {.Size = New Size(400, 300)}))
        Dim Created As [Function] = Nothing
        AddHandler Bar.FunctionCreated, Sub(s, e) Created = CType(e.ObjectChanged, [Function])
        Dim Analize As ToolStripItem = Item("Analize selected Function from FFT analisys - Show armonics y Time Domain")
        Analize.PerformClick()
        Assert.Equal(2, Visor.GraphCount)
        Dim Time As PointC() = CType(CType(Visor.CurrentGoV.BindedObject, BasicSystemCalc).Data, PointC())
        Near(Visor.XRange.Min, Time(0).Abscissa, 0.01)
        Near(Visor.XRange.Max, Time(Time.Length - 1).Abscissa, 0.2)
        Bar.FFTSpectrum.ArmonicCount = 5
        Analize.PerformClick()
        Assert.Equal(4, Created.Expresions(0).Split(New String() {"*sin("}, StringSplitOptions.None).Length - 1)
        Assert.Equal(2, Visor.GraphCount)
        ' Cosine parts of exactly 0 are joined with "+" as the others: 0*x rebuilds as 0.
        Dim Flat As FFTToolStripBar = FFTBar(Plot("0*x"), New VisorXYAdvanced(New Panel With {.Size = New Size(400, 300)}))
        Dim Series As String = CType(Flat.AnalizeSpectrum(), [Function]).Expresions(0)
        Assert.Contains("+0*cos(", Series)
        Assert.DoesNotContain(")0*cos(", Series)
    End Sub

    ' The selected parameter comes into and leaves the parametrics scanner.
    <Fact>
    Public Sub ParameterAddedAndRemoved()
        Dim Bar As New ParametricsToolStripBar(Bars)
        Dim P As New Parameter("PJ2")
        Bar.SelectedParameter = P
        Item("Add Selected Parameter").PerformClick()
        Assert.True(Bar.Scanner.Contains(P))
        Item("Remove Selected Parameter").PerformClick()
        Assert.False(Bar.Scanner.Contains(P))
    End Sub

    ' p runs 0..100 in steps of a twentieth; the function that uses p follows.
    <Fact>
    Public Sub SweepMovesTheParameterAndTheFunction()
        Dim Bar As New ParametricsToolStripBar(Bars)
        Dim P As New Parameter("PJ3")
        FunctionManager.Add(P)
        Bar.Add(P).Enable = True
        Bar.Scanner.ScannerProperties.NumberOfPoints = 20
        Dim Sys As AutoSystemCalc = Plot("0.1*z^2+z+PJ3-10")
        Dim Run As ToolStripItem = Item("Start Parametrics Scan")
        Item("Reset Parameter to Min Value").PerformClick()
        Assert.Equal(0, P.Real, 3)
        Item("Step Forward Parameter Value").PerformClick()
        Assert.Equal(5, P.Real, 3)
        Sys.Storage()
        Assert.Equal(5, CType(Sys.Data, PointC())(0).Module, 2)
        Item("Set Parameter To Max Value").PerformClick()
        Assert.Equal(100, P.Real, 3)
        Item("Step Back Parameter Value").PerformClick()
        Assert.Equal(95, P.Real, 3)
        Item("Reset Parameter to Min Value").PerformClick()
        Run.PerformClick()
        Dim Until As Date = Now.AddSeconds(10)
        Do While Not Bar.Scanner.ScannerProperties.IsAtTopValue AndAlso Now < Until
            Threading.Thread.Sleep(50)
        Loop
        Threading.Thread.Sleep(300)
        Assert.Equal(100, P.Real, 3)
        Assert.NotEqual(ScannerState.Scanning, Bar.Scanner.ScannerProperties.State)
    End Sub

    ' Each new root locus is a new object and becomes the active one.
    <Fact>
    Public Sub EachRootLocusIsNew()
        Dim Bar As New RLStripToolBar(New VisorComplexPlain(New Panel With {.Size = New Size(400, 300)}), Bars)
        Dim First As CYSANEX.TopLevel.Laplace.RootLocusBase = Bar.SelectedRootLocus
        Bar.CreateNewRootLocus()
        Assert.NotSame(First, Bar.SelectedRootLocus)
        Assert.Equal(2, Bar.RootLocuses.Count)
    End Sub
End Class
