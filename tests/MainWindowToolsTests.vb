Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.Test
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Parsing
Imports GraphicsObjects
Imports GraphicsUtilities
Imports MidRange
Imports Xunit

' F-M as the main window joins them: its menus, its selection and the bands it builds.
Public Class MainWindowToolsTests

    ''' <summary>
    ''' Reads a private field of the window by name through the shared test helper and casts it to
    ''' T. The tests use it to reach state the window keeps, such as the current function, the
    ''' bands, tree nodes and lookup tables, which it does not expose publicly.
    ''' </summary>
    Private Shared Function F(Of T)(ByVal w As FormBodeViewer, ByVal name As String) As T
        Return CYSANEXTestTests.Field(Of T)(w, name)
    End Function

    ''' <summary>
    ''' Finds a band item by its tooltip text among the bands hosted in ToolStripContainer1, so a
    ''' test clicks a band button the way a user would pick it by its tip.
    ''' </summary>
    Private Shared Function Item(ByVal w As FormBodeViewer, ByVal tip As String) As ToolStripItem
        Return GraphicsUtilitiesTests.BandItem(w.ToolStripContainer1, tip)
    End Function

    ' Fn > Add Function, the expression typed, Graphs > Add Function To Graph, then selected.
    Private Shared Function Plot(ByVal w As FormBodeViewer, ByVal expresion As String) As [Function]
        ' The order matters. Add Function creates the function the window then holds in Fn, so Fn
        ' is read only after the click. The expression goes on its first part before Add To Graph,
        ' so the graph is added with the typed expression already in place.
        w.ToolStripMenuItemAddFunction.PerformClick()
        Dim fn As [Function] = F(Of [Function])(w, "Fn")
        fn.Parts(0).Expresion = expresion
        w.ToolStripMenuItemAddFn2Graph.PerformClick()
        ' The bands act on the selected tree item, so the cursor, root-finder and FFT tests depend
        ' on this selection.
        w.SelectItm(fn, w.TreeViewItems)
        Return fn
    End Function

    Private Shared Function Data(ByVal w As FormBodeViewer, ByVal fn As FunctionBase) As PointC()
        ' Looks up the calculator the window keeps for each function in htblfnSysC and casts its
        ' Data to sampled complex points. A function that was never plotted has no key, so the
        ' lookup throws.
        Return CType(F(Of Dictionary(Of FunctionBase, BasicSystemCalc))(w, "htblfnSysC")(fn).Data, PointC())
    End Function

    ' The module of the sample nearest to x.
    Private Shared Function At(ByVal d As PointC(), ByVal x As Double) As Double
        ' OrderBy is stable, so on a tie the earlier sample wins, and an empty array makes First
        ' throw. Example: with samples at 0.9, 1.0 and 1.1 and x = 1, the module at 1.0 is
        ' returned.
        Return d.OrderBy(Function(p) Math.Abs(p.Abscissa - x)).First().Module
    End Function

    Private Shared Function Peak(ByVal d As PointC()) As PointC
        ' Among equal maxima the first sample in array order is returned, because
        ' OrderByDescending is stable.
        Return d.OrderByDescending(Function(p) p.Module).First()
    End Function

    Private Shared Sub Bode(ByVal w As FormBodeViewer)
        ' Selects index 1 of the main options combo and then applies BodeSettings. The Bode and
        ' root-locus tests call this before clicking a demo item so the window is already in that
        ' mode.
        w.ToolStripComboBoxMainOptions.SelectedIndex = 1
        w.BodeSettings()
    End Sub

    ' View > Zoom Toolbar shows and hides the band; a click in the phase visor makes it the
    ' zoom target, one in the complex plane does not.
    <Fact>
    Public Sub ZoomBandShowsAndTargetsTheSelectedVisor()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Dim zoom As ZoomToolStrip = F(Of ZoomToolStrip)(w, "ZoomToolBar")
                ' The zoom band starts hidden. Once shown by the menu item, it defaults to the
                ' module visor intVisorM.
                Assert.False(zoom.Visible)
                w.ToolStripMenuItemZoomToolbar.PerformClick()
                Assert.True(zoom.Visible)
                Assert.Same(F(Of VisorXYAdvanced)(w, "intVisorM"), zoom.Visor)
                ' Selecting the phase visor moves the zoom target there. Selecting the
                ' complex-plane visor next must leave the target on intVisorP.
                w.onSelectItm(F(Of VisorXYAdvanced)(w, "intVisorP"), EventArgs.Empty)
                Assert.Same(F(Of VisorXYAdvanced)(w, "intVisorP"), zoom.Visor)
                w.onSelectItm(F(Of VisorComplexPlain)(w, "intVisor2CP"), EventArgs.Empty)
                Assert.Same(F(Of VisorXYAdvanced)(w, "intVisorP"), zoom.Visor)
                ' The band's own show button hides it as well, not only the View menu item.
                w.ToolStripButtonShowZoom.PerformClick()
                Assert.False(zoom.Visible)
            End Sub)
    End Sub

    ' In split view the zoom band listens to the control the visor now draws on.
    <Fact>
    Public Sub ZoomBandFollowsTheVisorIntoSplitView()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                w.ToolStripMenuItemZoomToolbar.PerformClick()
                ' Split view is switched on after the band is shown. RenderControl is read after
                ' the split and compared with the band's private intRenderCtl, so the band must
                ' rebind when the visor is selected.
                w.ToolStripButtonSplitGraph.PerformClick()
                Dim visorM As VisorXYAdvanced = F(Of VisorXYAdvanced)(w, "intVisorM")
                w.onSelectItm(visorM, EventArgs.Empty)
                Assert.Same(visorM.RenderControl, CYSANEXTestTests.Field(Of Control)(F(Of ZoomToolStrip)(w, "ZoomToolBar"), "intRenderCtl"))
            End Sub)
    End Sub

    ' The selected function's graph takes the cursors; each new cursor gets a node.
    <Fact>
    Public Sub CursorsGoOnTheSelectedGraphWithANodeEach()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                ' The cursor bar is shown before Plot selects the function, so the selection
                ' reaches the bar while it is visible.
                w.ToolStripButtonShowCursorToolBar.PerformClick()
                Dim fn As [Function] = Plot(w, "sin(x)")
                Dim bar As CursorToolStripBar = F(Of CursorToolStripBar)(w, "CursorToolBar")
                Assert.True(bar.Visible)
                ' htblfnGoV maps each function to its graph on the visor, and the bar's
                ' SelectedGoV must be that same instance.
                Assert.Same(F(Of Dictionary(Of FunctionBase, GraphOfVisorSimple))(w, "htblfnGoV")(fn), bar.SelectedGoV)
                Item(w, "Add new Cursors").PerformClick()
                ' There is one node under tnCursors per cursor. The following check keeps the test
                ' from passing when both counts are zero.
                Assert.Equal(bar.Cursors.Count, F(Of TreeNode)(w, "tnCursors").Nodes.Count)
                Assert.True(bar.Cursors.Count > 0)
            End Sub)
    End Sub

    ' The selected function goes to the root finder; its result reaches status and log.
    <Fact>
    Public Sub RootOfTheSelectedFunctionIsReported()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                w.ToolStripMenuItemRootFinderToolBar.PerformClick()
                ' 2*x-3 crosses zero at x = 1.5, and bisection must land within 0.005 of it.
                Plot(w, "2*x-3")
                Item(w, "Add Selected Function").PerformClick()
                Item(w, "Bisection").PerformClick()
                Dim finder As FindRootToolStripBar = F(Of FindRootToolStripBar)(w, "FRToolBar")
                GraphicsUtilitiesTests.Near(1.5, finder.RootFinderObject.RootValue, 0.005)
                ' The status text is built with CStr of the same RootValue, so the string must
                ' match exactly. The log must contain that same text.
                Assert.Equal("Root Found at x = " & CStr(finder.RootFinderObject.RootValue), w.ToolStripStatusLabel1.Text)
                Assert.Contains(w.ToolStripStatusLabel1.Text, w.TextBoxLog.Text)
            End Sub)
    End Sub

    ' The selected plotted function's module spectrum lands on the lower (phase) visor.
    <Fact>
    Public Sub SpectrumOfTheSelectedFunctionGoesBelow()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                ' The FFT band's Module button works on the selected plotted function. Its
                ' spectrum becomes the current graph of intVisorP, named "Module Components".
                w.ToolStripMenuItemFFTToolBar.PerformClick()
                Plot(w, "sin(2*pi*x)")
                Item(w, "Module").PerformClick()
                Dim lower As VisorXYAdvanced = F(Of VisorXYAdvanced)(w, "intVisorP")
                Assert.Equal("Module Components", lower.CurrentGoV.Name)
            End Sub)
    End Sub

    ' Analize shows the series and gives the function it builds a node and a curve on the
    ' module visor; a second Analize rewrites it, no second node.
    <Fact>
    Public Sub AnalizedSeriesGetsANodeAndACurve()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Plot(w, "sin(2*pi*x)")
                Item(w, "Module").PerformClick()
                Dim analize As ToolStripItem = Item(w, "Analize selected Function from FFT analisys - Show armonics y Time Domain")
                analize.PerformClick()
                ' The series the window reports contains a first-harmonic sine term, which shows
                ' up in the status text.
                Assert.Contains("*sin(1*", w.ToolStripStatusLabel1.Text)
                Dim parseable As TreeNode = F(Of TreeNode)(w, "tnParseableFn")
                ' Two nodes under tnParseableFn: the plotted function and the one built from the
                ' series. The module visor likewise holds two graphs.
                Assert.Equal(2, parseable.Nodes.Count)
                Assert.Equal(2, F(Of VisorXYAdvanced)(w, "intVisorM").GraphCount)
                ' A second Analize rewrites the built function instead of adding another node.
                analize.PerformClick()
                Assert.Equal(2, parseable.Nodes.Count)
            End Sub)
    End Sub

    ' Hidden at start; View > Parametric Toolbar shows it, again hides it.
    <Fact>
    Public Sub ParametricBandShowsAndHides()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Dim bar As ParametricsToolStripBar = F(Of ParametricsToolStripBar)(w, "ParamToolBar")
                ' Each click of the menu item toggles ToolBarIsVisible, so two clicks return the
                ' band to hidden.
                Assert.False(bar.ToolBarIsVisible)
                w.ParametricToolbarToolStripMenuItem.PerformClick()
                Assert.True(bar.ToolBarIsVisible)
                w.ParametricToolbarToolStripMenuItem.PerformClick()
                Assert.False(bar.ToolBarIsVisible)
            End Sub)
    End Sub

    ' The selected parameter's node comes under Controlled and goes; its controller is
    ' listed under the Parametrics Scanner, whose Points set the step.
    <Fact>
    Public Sub ControlledParameterNodeAndScanner()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                w.ToolStripMenuItemCreateParameter.PerformClick()
                ' Create Parameter puts the new parameter in the property grid, which is where the
                ' test picks it up.
                Dim p As Parameter = CType(w.PropertyGrid1.SelectedObject, Parameter)
                w.SelectItm(p, w.TreeViewItems)
                ' Add Selected Parameter acts on the tree selection, hence the SelectItm call just
                ' before it.
                Item(w, "Add Selected Parameter").PerformClick()
                Dim controlled As TreeNode = F(Of TreeNode)(w, "tnParamsControlled")
                Assert.Equal({p.Name}, CYSANEXTestTests.Texts(controlled.Nodes))
                Dim scanner As ComplexMultiScanner = F(Of ParametricsToolStripBar)(w, "ParamToolBar").Scanner
                ' Nodes.Find searches all levels and the first match is taken. Selecting the
                ' scanner node lists its controllers, named after the parameter plus "
                ' Controller", and puts its descriptor in the property grid.
                w.TreeViewItems.SelectedNode = w.TreeViewItems.Nodes.Find("Parametrics Scanner", True)(0)
                Assert.Equal(p.Name & " Controller", w.ListViewSubItems.Items(0).Text)
                ' Setting Points on the descriptor must write through to the scanner's
                ' NumberOfPoints.
                CType(w.PropertyGrid1.SelectedObject, ScannerPropertiesDescriptorBase).Points = 20
                Assert.Equal(20, scanner.ScannerProperties.NumberOfPoints)
                ' Selecting the scanner node moved the selection, so the parameter is reselected
                ' before removal, which also acts on the selection.
                w.SelectItm(p, w.TreeViewItems)
                Item(w, "Remove Selected Parameter").PerformClick()
                Assert.Empty(controlled.Nodes)
            End Sub)
    End Sub

    ' The root locus demos in a row; each computes its own locus from its own poles,
    ' plots Af and gets a node that lists A, B, Af.
    <Fact>
    Public Sub RootLocusDemosEachShowTheirOwnLocus()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Bode(w)
                Dim rlBar As RLStripToolBar = F(Of RLStripToolBar)(w, "RLToolBar")
                Dim plane As VisorComplexPlain = F(Of VisorComplexPlain)(w, "intVisor2CP")
                ' Maps each demo item to the open-loop poles its branches must start at, listed in
                ' ascending order to match the sorted starts.
                Dim demos As New Dictionary(Of ToolStripItem, Double()) From {
                    {w.ToolStripMenuItemAmplifierWith3Poles, {-4000, -1500, -100}},
                    {w.ToolStripMenuItemAmplifierWith2Poles, {-4000, -100}},
                    {w.ToolStripMenuItemDerivador, {-10, 0}},
                    {w.ToolStripMenuItemIntegrador, {-5000000, -10}},
                    {w.ToolStripMenuItemUnrealAmplifier, {-1500, -100}}}
                Dim seen As New List(Of RootLocusBase)
                For Each demo As KeyValuePair(Of ToolStripItem, Double()) In demos
                    demo.Key.PerformClick()
                    Dim rl As RootLocusBase = rlBar.SelectedRootLocus
                    ' DoesNotContain proves each demo builds a new locus rather than reusing the
                    ' one shown before.
                    Assert.DoesNotContain(rl, seen)
                    seen.Add(rl)
                    ' Takes the real part of the first point of each branch on the
                    ' ConstantSign.Plus side and sorts the values. Example: the two-pole demo must
                    ' give {-4000, -100}, which also fixes the branch count at two.
                    Dim starts As Double() = CType(rl.Data, Branch()).Select(Function(b) b(ConstantSign.Plus)(0).Real).OrderBy(Function(x) x).ToArray()
                    Assert.Equal(demo.Value, starts)
                    Assert.True(plane.Contains(rl))
                    ' The locus is on the complex plane, and its Af function has its own graph
                    ' registered in htblfnGoV.
                    Assert.True(F(Of Dictionary(Of FunctionBase, GraphOfVisorSimple))(w, "htblfnGoV").ContainsKey(rl.LaplaceGlobalFeedBackedObject))
                Next
                ' A change of A wakes the plane once through the locus's own graph.
                Dim last As RootLocusBase = seen(seen.Count - 1)
                ' The plane's graph whose BindedObject is the last locus. Only DataChanged events
                ' raised by that graph are counted.
                Dim rlGraph As Object = plane.ArrGraphs.OfType(Of GraphOfVisorSimple).First(Function(g) g.BindedObject Is last)
                Dim woke As Integer
                AddHandler plane.DataChanged, Sub(s, e) If s Is rlGraph Then woke += 1
                ' Doubling A's Real must raise exactly one DataChanged through the locus graph,
                ' neither none nor one per dependent object.
                CType(last.LaplaceDirectObject, LaplaceFunction).Real *= 2
                Assert.Equal(1, woke)
                Dim nodes As TreeNodeCollection = F(Of TreeNode)(w, "tnRL").Nodes
                ' Each demo adds its own node under tnRL, so the node count equals the number of
                ' demos.
                Assert.Equal(demos.Count, nodes.Count)
                ' Selecting the second node shows that locus in the property grid and lists the
                ' names of A, B and Af in that order.
                w.TreeViewItems.SelectedNode = nodes(1)
                Dim second As RootLocusBase = seen(1)
                Assert.Same(second, w.PropertyGrid1.SelectedObject)
                Assert.Equal({second.LaplaceDirectObject.Name, second.LaplaceFeedbackObject.Name, second.LaplaceGlobalFeedBackedObject.Name},
                             w.ListViewSubItems.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
            End Sub)
    End Sub

    ' The Show 3D button shows the selected function, not the first one shown; a parameter
    ' selected keeps the shown one, which still re-samples when it changes.
    <Fact>
    Public Sub Show3DTakesTheSelectedFunction()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Dim d3d As Visor3D = w.FullD3DControl1.d3dObj
                d3d.ComplexValueShowed = ComplexTarget.Module
                ' FunctionManager.Add registers the functions directly, without going through the
                ' menus.
                Dim first As [Function] = FunctionManager.Add("z")
                Dim second As [Function] = FunctionManager.Add("2*z")
                w.SelectItm(first, Nothing)
                w.ToolStripButtonShow3D.PerformClick()
                ' The sample at matrix cell (0,0) scales with the coefficient. z gives 14.142, 2*z
                ' gives 28.284 and 3*z gives 42.426, which shows which function is on display.
                GraphicsUtilitiesTests.Near(14.142, d3d.ComplexPlainMatrix(0, 0), 0.001)
                w.SelectItm(second, Nothing)
                w.ToolStripButtonShow3D.PerformClick()
                GraphicsUtilitiesTests.Near(28.284, d3d.ComplexPlainMatrix(0, 0), 0.001)
                ' With a parameter selected, Show 3D keeps the function already shown.
                w.SelectItm(New Parameter("PL1"), Nothing)
                w.ToolStripButtonShow3D.PerformClick()
                GraphicsUtilitiesTests.Near(28.284, d3d.ComplexPlainMatrix(0, 0), 0.001)
                ' Selecting first without clicking Show 3D does not switch the view. Editing
                ' second's expression re-samples the shown function to three times the z value.
                w.SelectItm(first, Nothing)
                second.Parts(0).Expresion = "3*z"
                GraphicsUtilitiesTests.Near(42.426, d3d.ComplexPlainMatrix(0, 0), 0.001)
            End Sub)
    End Sub

    ' Each Bode demo from a fresh start: |F| at 1 Hz, then at 1 MHz or, for Af, its peak.
    <Fact>
    Public Sub BodeDemosDrawTheirCurves()
        ' Item, field holding the result, |F(1 Hz)|, |F(1 MHz)| or the peak (frequency, |Af|).
        Dim demos As Object()() = {
            New Object() {"ToolStripMenuItemOpenLoopAmplifier", "Fn", 100000.0, 9.95},
            New Object() {"ToolStripMenuItem1OpenLoopAmplifier", "LapFn", 100000.0, 9.95},
            New Object() {"ToolStripMenuItemLM741", "Fn", 99504.0, 0.98},
            New Object() {"ToolStripMenuItem1LM741", "LapFn", 99504.0, 0.98},
            New Object() {"ToolStripMenuItemAmplifierWithFeedBack", "Fn", 9.999, 1000000.0, 100.0},
            New Object() {"ToolStripMenuItemMixedAmplifierWithFeedBack", "Fn", 99.9, 300000.0, 316.0}}
        ' Each demo runs in a fresh window so state from an earlier demo cannot carry over.
        For Each demo As Object() In demos
            CYSANEXTestTests.WithMainWindow(
                Sub(w)
                    Bode(w)
                    ' The demo row names the menu item field, and the second entry names the field
                    ' that then holds the result, either Fn or LapFn.
                    F(Of ToolStripItem)(w, CStr(demo(0))).PerformClick()
                    Dim d As PointC() = Data(w, F(Of FunctionBase)(w, CStr(demo(1))))
                    ' |F(1 Hz)| must be within 1 % of the expected value.
                    GraphicsUtilitiesTests.Near(CDbl(demo(2)), At(d, 1), CDbl(demo(2)) * 0.01)
                    ' Four-entry rows check |F(1 MHz)| within 10 %. Five-entry rows check the peak
                    ' within 30 %. Example: the feedback amplifier row accepts a peak between
                    ' 700000 and 1300000 Hz with a height between 70 and 100 + 30.
                    If demo.Length = 4 Then
                        GraphicsUtilitiesTests.Near(CDbl(demo(3)), At(d, 1000000.0), CDbl(demo(3)) * 0.1)
                    Else
                        GraphicsUtilitiesTests.Near(CDbl(demo(3)), Peak(d).Abscissa, CDbl(demo(3)) * 0.3)
                        GraphicsUtilitiesTests.Near(CDbl(demo(4)), Peak(d).Module, CDbl(demo(4)) * 0.3)
                    End If
                End Sub)
        Next
    End Sub

    ' The 2D - 3D single function demos in a row (Linear), their marks.
    <Fact>
    Public Sub SingleFunctionDemosDrawTheirCurves()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                ' Each row is a pair of x and expected module, and each is checked within 0.2. The
                ' demos run in one window and Fn is reread after every click.
                Dim marks As New Dictionary(Of ToolStripItem, Double(,)) From {
                    {w.ToolStripMenuItemCosineFunction, {{0, 1}, {1.83, 1}, {0.916, 0}}},
                    {w.ToolStripMenuItemExponentialDecrecientFunct, {{-1, 13.87}, {4.71, 0.95}}},
                    {w.ToolStripMenuItemStepFunctionAsX2, {{1.8, 0}, {2.2, 1}}},
                    {w.RampFunctionToolStripMenuItem, {{-0.5, 0}, {5, 5}}},
                    {w.ToolStripMenuItemParabolicFunction2, {{-5, 12.5}, {6.18, 0}}}}
                For Each demo As KeyValuePair(Of ToolStripItem, Double(,)) In marks
                    demo.Key.PerformClick()
                    Dim d As PointC() = Data(w, F(Of FunctionBase)(w, "Fn"))
                    For i As Integer = 0 To demo.Value.GetUpperBound(0)
                        GraphicsUtilitiesTests.Near(demo.Value(i, 1), At(d, demo.Value(i, 0)), 0.2)
                    Next
                Next
            End Sub)
    End Sub

    ' The parametric demos in a row: parabolic swept by p; the pulse p = 2, 1 on 0..2,
    ' split, its spectrum below; RLC's Vt from 0 settling at 1 over 0..2 ms, R = 100 swept
    ' 0.1..1000, RLCinPlain in 3D; then the 3D Sinc takes the 3D view.
    <Fact>
    Public Sub ParametricDemosRunInARow()
        CYSANEXTestTests.WithMainWindow(
            Sub(w)
                Dim bar As ParametricsToolStripBar = F(Of ParametricsToolStripBar)(w, "ParamToolBar")
                w.ToolStripMenuItemParabolicFunction.PerformClick()
                Dim parabola As FunctionBase = F(Of FunctionBase)(w, "Fn")
                ' The parabolic demo gives 12.5 at x = -5. One Step Forward changes p, and
                ' rereading the same function's data then gives 11.5.
                GraphicsUtilitiesTests.Near(12.5, At(Data(w, parabola), -5), 0.1)
                Item(w, "Step Forward Parameter Value").PerformClick()
                GraphicsUtilitiesTests.Near(11.5, At(Data(w, parabola), -5), 0.1)

                w.ToolStripMenuItemVariableWidthPulse.PerformClick()
                Dim pulse As PointC() = Data(w, F(Of FunctionBase)(w, "Fn"))
                ' Samples on either side of 0 and 2 must match exactly, which gives 1 only inside
                ' the width of 2.
                Assert.Equal({0.0, 1, 1, 0}, {At(pulse, -0.3), At(pulse, 0.3), At(pulse, 1.7), At(pulse, 2.3)})
                ' The pulse demo itself switches split view on and sends its spectrum to the lower
                ' visor.
                Assert.True(w.ToolStripButtonSplitGraph.Checked)
                Assert.Equal("Module Components", F(Of VisorXYAdvanced)(w, "intVisorP").CurrentGoV.Name)

                w.ToolStripMenuItemRLCResonantCircuit.PerformClick()
                Dim vt As PointC() = Data(w, F(Of FunctionBase)(w, "Fn"))
                ' Vt must span 0 to 0.002, rising from 0 and ending at 1 within 0.001.
                GraphicsUtilitiesTests.Near(0, vt.First().Abscissa, 0.00001)
                GraphicsUtilitiesTests.Near(0.002, vt.Last().Abscissa, 0.0001)
                GraphicsUtilitiesTests.Near(0, vt.First().Module, 0.001)
                GraphicsUtilitiesTests.Near(1, vt.Last().Module, 0.001)
                ' The scanner range is 0.1..1000, and R starts at 100.
                Assert.Equal(New RangeF(0.1, 1000), bar.Scanner.ScannerProperties.Range)
                Dim r As Parameter = bar.Scanner.Items.Single(Function(m) m.Target.Name = "R").Target
                Assert.Equal(100.0, r.Real)
                ' Reset and Set To Max drive R to the two ends of the scanner range.
                Item(w, "Reset Parameter to Min Value").PerformClick()
                GraphicsUtilitiesTests.Near(0.1, r.Real, 0.0001)
                Item(w, "Set Parameter To Max Value").PerformClick()
                GraphicsUtilitiesTests.Near(1000, r.Real, 0.01)
                ' The RLC demo makes RLCinPlain the function selected for the 3D view.
                Assert.Equal("RLCinPlain", F(Of FunctionBase)(w, "Selected3Dfn").Name)

                w.ToolStripMenuItemSincWaves.PerformClick()
                Dim sinc As FunctionBase = F(Of FunctionBase)(w, "Fn")
                ' The sinc curve peaks at x = 0, within 0.1, and it replaces RLCinPlain as
                ' Selected3Dfn.
                GraphicsUtilitiesTests.Near(0, Peak(Data(w, sinc)).Abscissa, 0.1)
                Assert.Same(sinc, F(Of FunctionBase)(w, "Selected3Dfn"))
            End Sub)
    End Sub
End Class
