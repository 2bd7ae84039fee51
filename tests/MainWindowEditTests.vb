Imports System.Reflection
Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.Test
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Parsing
Imports GraphicsObjects
Imports Xunit
Imports Tests.CYSANEXTestTests

' The main window, through its menus, its selection and the methods they call.
Public Class MainWindowEditTests
    ' A private method of the window, called as its menu handler calls it.
    Private Shared Function Run(ByVal w As FormBodeViewer, ByVal name As String, ParamArray args() As Object) As Object
        ' The overload is found from the runtime types of the arguments, so each must be passed
        ' with the exact parameter type (0.0F for a Single, not 0.0). An argument of Nothing can't
        ' be used here, because GetType on it throws.
        Dim types() As Type = args.Select(Function(a) a.GetType()).ToArray()
        ' Only non-public instance methods of the window are searched. If no method matches the
        ' name and types, GetMethod returns Nothing and the Invoke call fails. The result is
        ' whatever the method returns, or Nothing for a Sub.
        Return GetType(FormBodeViewer).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, types, Nothing).Invoke(w, args)
    End Function

    ' Answers the Yes/No boxes that follow with Yes, as a user would.
    Private Shared Function AnswerYes() As Timer
        ' A Windows Forms timer ticks on the UI thread's message loop. That loop keeps running
        ' inside a modal message box, so the tick can answer a box that the calling code is still
        ' blocked on.
        Dim t As New Timer() With {.Interval = 20}
        ' The timer is not stopped by its own handler. Every box shown until the caller calls Stop
        ' is answered, so one timer covers several removals in a row.
        AddHandler t.Tick, Sub()
                               ' ToArray takes a snapshot of the open forms, so forms that close
                               ' as their result is set don't change the sequence being walked.
                               For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                   ' Forms are matched by type name, and setting DialogResult on a
                                   ' modal form closes it with Yes as the answer.
                                   If frm.GetType().Name = "MessageBoxForm" Then frm.DialogResult = DialogResult.Yes
                               Next
                           End Sub
        ' The timer must be started before the menu click that shows the box, since that click
        ' returns only after the box is answered.
        t.Start()
        ' The caller owns the timer and stops it after the last box; left running, it would also
        ' answer later boxes.
        Return t
    End Function

    ' Whether the completion list showed when the editor last opened.
    Private Shared ListAtOpening As Boolean

    ' Answers the expression editor once it shows: the text and OK, or Cancel when text is Nothing;
    ' a key typed first (such as "+") opens the completion list.
    Private Shared Sub AnswerEditor(ByVal text As String, Optional ByVal key As String = Nothing)
        ' The editor is taken once, before it is shown. The same object is read again after the
        ' dialog closes, so its list state carries from one opening to the next.
        Dim ed As FormEditor = FormPropertyEditorUI.Editor
        Dim t As New Timer() With {.Interval = 20}
        AddHandler t.Tick, Sub()
                               ' Ticks before the editor is visible do nothing, so the handler
                               ' waits for the menu click that opens it.
                               If Not ed.Visible Then Return
                               ' Stopping on the first visible tick answers exactly one opening,
                               ' so this must be called again before each click that opens the
                               ' editor.
                               t.Stop()
                               ' The list's visibility is read before any key is typed, so it
                               ' records the state the editor opened in, not one caused by the
                               ' key.
                               ListAtOpening = Field(Of ListView)(ed, "lstv_Commands").Visible
                               ' Only the first character of the key is sent, through the text
                               ' control's protected OnKeyPress, as if typed.
                               If key IsNot Nothing Then GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Field(Of Control)(ed, "qcTextEditor"), New Object() {New KeyPressEventArgs(key(0))})
                               ' With no text, Cancel is pressed and the expression stays as it
                               ' was; after a typed "+" and Cancel, x^2 still gives 9 at x = 3.
                               If text Is Nothing Then
                                   Field(Of Button)(ed, "ButtonCancel").PerformClick()
                               Else
                                   ' The whole text of the editor is replaced before OK, so
                                   ' earlier content does not remain.
                                   Field(Of Control)(ed, "qcTextEditor").Text = text
                                   Field(Of Button)(ed, "ButtonOK").PerformClick()
                               End If
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Node(ByVal w As FormBodeViewer, ByVal o As Object) As TreeNode
        ' Looks up the window's object-to-node map; an object with no node makes the dictionary
        ' indexer throw KeyNotFoundException.
        Return Field(Of Dictionary(Of Object, TreeNode))(w, "htblObjNode")(o)
    End Function

    ' A tree click on the object's node.
    Private Shared Sub Pick(ByVal w As FormBodeViewer, ByVal o As Object)
        ' Clearing the selection first makes the next assignment a real change, so the window's
        ' selection handling runs even when the node was already selected.
        w.TreeViewItems.SelectedNode = Nothing
        w.TreeViewItems.SelectedNode = Node(w, o)
    End Sub

    Private Shared Function Data(ByVal w As FormBodeViewer, ByVal fn As FunctionBase) As PointC()
        ' Reads the calc system the window keeps for the function and returns its last computed
        ' samples, which are the points the plot drew.
        Return CType(Field(Of Dictionary(Of FunctionBase, MidRange.BasicSystemCalc))(w, "htblfnSysC")(fn).Data, PointC())
    End Function

    ' The sample nearest to x.
    Private Shared Function At(ByVal d As PointC(), ByVal x As Double) As PointC
        ' Sorts every sample by distance to x and takes the first. On a tie the earlier sample
        ' wins, because OrderBy keeps the original order, and an empty array makes First throw.
        Return d.OrderBy(Function(p) System.Math.Abs(p.Abscissa - x)).First()
    End Function

    Private Shared Sub Bode(ByVal w As FormBodeViewer)
        ' Index 1 of the main options combo is the Bode setup these checks rely on. BodeSettings
        ' then applies it, and callers do this before any function is added or plotted.
        w.ToolStripComboBoxMainOptions.SelectedIndex = 1
        w.BodeSettings()
    End Sub

    ' Sing > Add Laplace Function (gain 100), then a tree click on its node.
    Private Shared Function NewLaplace(ByVal w As FormBodeViewer) As LaplaceFunction
        ' The menu item creates the function (gain 100) and adds its node as the last child of the
        ' Laplace functions node.
        w.ToolStripMenuItemAddLaplaceFuncion.PerformClick()
        ' The new object is found through the node-to-object map, the reverse of the map that Node
        ' reads.
        Dim fn As LaplaceFunction = CType(Field(Of Dictionary(Of TreeNode, Object))(w, "htblNodeObj")(Field(Of TreeNode)(w, "tnLaplaceFn").LastNode), LaplaceFunction)
        ' Picking the new function makes it the target of the pole, zero and graph menu items that
        ' follow.
        Pick(w, fn)
        Return fn
    End Function

    Private Shared Function Sing(ByVal w As FormBodeViewer, ByVal real As Single, ByVal cero As Boolean, ByVal fn As LaplaceFunction) As Singularity
        ' Passes the real part, an imaginary part of 0.0F and the zero flag, typed as the private
        ' method expects. For example, Sing(w, -10, False, fn) adds a pole at -10 to fn.
        Return CType(Run(w, "CreateSing", real, 0.0F, cero, fn), Singularity)
    End Function

    ' Fn > Add Function, the expression set, Graphs > Add Function To Graph.
    Private Shared Function Plot(ByVal w As FormBodeViewer, ByVal expresion As String) As [Function]
        ' Adding a function stores the new object in the window's Fn field, where it is read back
        ' just after.
        w.ToolStripMenuItemAddFunction.PerformClick()
        Dim fn As [Function] = Field(Of [Function])(w, "Fn")
        ' Only the first part's expression is set; the menu item that follows plots the function
        ' just added, with no Pick between.
        fn.Parts(0).Expresion = expresion
        w.ToolStripMenuItemAddFn2Graph.PerformClick()
        Return fn
    End Function

    ''' <summary>
    ''' An error colours the status label brown on white, and a warning then turns it yellow with
    ''' its text. The log keeps both messages in order, joined by a newline.
    ''' </summary>
    <Fact>
    Public Sub MessagesColourTheStatusAndFillTheLogUntilCleared()
        WithMainWindow(Sub(w)
                           garviTor.MessageManager.Send(Me, New garviTor.MessageEventArgs("bad", garviTor.MessageEventArgs.EMessageType.Error))
                           Assert.Equal(Drawing.Color.Brown, w.ToolStripStatusLabel1.BackColor)
                           Assert.Equal(Drawing.Color.White, w.ToolStripStatusLabel1.ForeColor)
                           garviTor.MessageManager.Send(Me, New garviTor.MessageEventArgs("careful", garviTor.MessageEventArgs.EMessageType.Warning))
                           Assert.Equal(Drawing.Color.Yellow, w.ToolStripStatusLabel1.BackColor)
                           Assert.Equal("careful", w.ToolStripStatusLabel1.Text)
                           Assert.Contains("bad" & vbNewLine & "careful", w.TextBoxLog.Text)
                           ' The log tab is selected first: Button.PerformClick does nothing when
                           ' the button can't be selected, as on a hidden tab page.
                           CType(w.TabPageInfo.Parent, TabControl).SelectedTab = w.TabPageInfo
                           w.btnClearLog.PerformClick()
                           Assert.Equal("", w.TextBoxLog.Text)
                       End Sub)
    End Sub

    ''' <summary>
    ''' The list writes one line per available function, 29 in all. RemoveEmptyEntries drops the
    ''' blank left after the last newline.
    ''' </summary>
    <Fact>
    Public Sub ListAvailableFunctionsWritesOneLineEach()
        WithMainWindow(Sub(w)
                           w.ToolStripMenuItemListAvailableFunctions.PerformClick()
                           Dim lines() As String = w.TextBoxLog.Text.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
                           Assert.Equal(29, lines.Length)
                           Assert.Contains("Sine - complex Sine function: sin(Z)", lines)
                       End Sub)
    End Sub

    <Fact>
    Public Sub MainEndsWithExitCodeZeroWhenTheWindowCloses()
        ' Main blocks in the window's message loop, so the timer must start before it and close
        ' the window from inside that loop.
        Dim t As New Timer() With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.OfType(Of FormBodeViewer)().ToArray()
                                   ' Stopping before Close keeps later ticks from closing anything
                                   ' again. Main then returns 0 and no such window stays open.
                                   t.Stop() : frm.Close()
                               Next
                           End Sub
        t.Start()
        Assert.Equal(0, FormBodeViewer.Main())
        Assert.Empty(Application.OpenForms.OfType(Of FormBodeViewer)())
    End Sub

    ''' <summary>
    ''' A new function gets a node whose text starts with "Func" under the parseable functions node.
    ''' Its default expression gives 1 at pi/2, as sin(x) does.
    ''' </summary>
    <Fact>
    Public Sub AddFunctionListsSinXUnderParseableFunctions()
        WithMainWindow(Sub(w)
                           w.ToolStripMenuItemAddFunction.PerformClick()
                           Dim fn As [Function] = Field(Of [Function])(w, "Fn")
                           Assert.Same(Field(Of TreeNode)(w, "tnParseableFn"), Node(w, fn).Parent)
                           Assert.StartsWith("Func", Node(w, fn).Text)
                           Assert.Equal(1.0, fn.Calc(System.Math.PI / 2).Real, 6)
                       End Sub)
    End Sub

    ' The editor button writes the expression and redraws; Cancel keeps it; a new name reaches
    ' the editor's "User Functions" rows; the window is usable after the dialog.
    <Fact>
    Public Sub EditorWritesTheExpressionAndListsNewNames()
        ' The function starts as sin(x), and the editor turns it into x^2, so the stored curve
        ' reads about 25 at x = 5.
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = Plot(w, "sin(x)")
                           Pick(w, fn)
                           AnswerEditor("x^2")
                           w.ToolStripButtonShowExpresionEditor.PerformClick()
                           Assert.Equal(25.0, At(Data(w, fn), 5).Module, 1)
                           ' Cancel with a typed "+" leaves x^2, which gives 9 at x = 3. The
                           ' function's name then appears as a row in the editor's command list,
                           ' and the window is enabled again after the modal dialog.
                           AnswerEditor(Nothing, "+")
                           w.ToolStripButtonShowExpresionEditor.PerformClick()
                           Assert.Equal(9.0, fn.Calc(3.0).Real, 6)
                           Assert.NotNull(Field(Of ListView)(FormPropertyEditorUI.Editor, "lstv_Commands").Items(fn.Name))
                           Assert.True(w.Enabled)
                           ' Closed with the completion list open: the next opening starts without it.
                           AnswerEditor("x^3")
                           w.ToolStripButtonShowExpresionEditor.PerformClick()
                           Assert.False(ListAtOpening)
                           Assert.Equal(27.0, fn.Calc(3.0).Real, 6)
                       End Sub)
    End Sub

    ''' <summary>
    ''' Setting Name on the object alone, with no menu call, changes the text of its tree node.
    ''' </summary>
    <Fact>
    Public Sub RenamingAFunctionRenamesItsNode()
        WithMainWindow(Sub(w)
                           w.ToolStripMenuItemAddFunction.PerformClick()
                           Dim fn As [Function] = Field(Of [Function])(w, "Fn")
                           fn.Name = "Renamed"
                           Assert.Equal("Renamed", Node(w, fn).Text)
                       End Sub)
    End Sub

    ' A function on both visors loses both graphs; one without a graph still goes to the bin.
    <Fact>
    Public Sub RemoveFunctionTakesItsGraphsAndMovesItsNode()
        ' The first function is plotted on the module visor and then added to the phase graph; the
        ' second is only added, with no graph.
        WithMainWindow(Sub(w)
                           Dim both As [Function] = Plot(w, "x")
                           Pick(w, both)
                           w.ToolStripMenuItemAddFunctionToPhaseGraph.PerformClick()
                           w.ToolStripMenuItemAddFunction.PerformClick()
                           Dim bare As [Function] = Field(Of [Function])(w, "Fn")
                           ' One Yes timer answers the confirmation of both removals, and it is
                           ' stopped after the loop.
                           Dim t As Timer = AnswerYes()
                           For Each fn As [Function] In {both, bare}
                               Pick(w, fn)
                               w.ToolStripMenuItemRemoveFunction.PerformClick()
                               Assert.Same(Field(Of TreeNode)(w, "tnRecycleBin"), Node(w, fn).Parent)
                           Next
                           t.Stop()
                           ' Both visors end with no graphs, so the removal took the phase graph
                           ' as well as the module one.
                           Assert.Equal(0, Field(Of VisorXYAdvanced)(w, "intVisorM").GraphCount)
                           Assert.Equal(0, Field(Of VisorXYAdvanced)(w, "intVisorP").GraphCount)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ParameterRealLiftsAPlotThatUsesIt()
        ' A new parameter becomes the window's selected object, with its node under the parameters
        ' node and a real value of 1.
        WithMainWindow(Sub(w)
                           w.ToolStripMenuItemCreateParameter.PerformClick()
                           Dim p As Parameter = Field(Of Parameter)(w, "selectedObj")
                           Assert.Same(Field(Of TreeNode)(w, "tnParams"), Node(w, p).Parent)
                           Assert.Equal(1.0, p.Real)
                           Dim fn As [Function] = Plot(w, "x+" & p.Name)
                           ' The curve x+p at x = 5 reads 5 + 1 = 6. Setting p.Real to 3 with no
                           ' menu call lifts it to 8, so the stored curve follows the parameter.
                           Assert.Equal(6.0, At(Data(w, fn), 5).Module, 1)
                           p.Real = 3
                           Assert.Equal(8.0, At(Data(w, fn), 5).Module, 1)
                       End Sub)
    End Sub

    ''' <summary>
    ''' With gain 100 and no singularities the module is 100 at both x = 1 and x = 100000: a flat
    ''' line, which is 40 dB.
    ''' </summary>
    <Fact>
    Public Sub AddLaplaceFunctionIsAFlat40dBLineInBode()
        WithMainWindow(Sub(w)
                           Bode(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           w.ToolStripMenuItemAddFn2Graph.PerformClick()
                           Assert.Equal(100.0, At(Data(w, fn), 1).Module, 6)
                           Assert.Equal(100.0, At(Data(w, fn), 100000).Module, 6)
                       End Sub)
    End Sub

    ' The four items act on the function picked in the tree, with whole random values; a
    ' conjugated pair gives F both singularities and one node; the list shows pole 6, zero 7,
    ' conjugated pole 8, conjugated zero 9 (the list-view image keys).
    <Fact>
    Public Sub PolesAndZerosGoToThePickedFunction()
        ' The four items act on the picked function. The plain pole and zero add one each, and
        ' each conjugated item adds a pair: 1 + 1 + 2 + 2 = 6 singularities, of which 1 + 2 = 3
        ' are poles.
        WithMainWindow(Sub(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           w.ToolStripMenuItemAddPole.PerformClick()
                           w.AddCeroToolStripMenuItem.PerformClick()
                           w.AddConjugatedPolesToolStripMenuItem.PerformClick()
                           w.AddConjugatedCerosToolStripMenuItem.PerformClick()
                           Assert.Equal(6, fn.SingCount)
                           Assert.Equal(3, fn.PoleCount)
                           ' Four child nodes for six singularities: each conjugated pair shares
                           ' one node.
                           Assert.Equal(4, Node(w, fn).Nodes.Count)
                           For Each s As Singularity In fn.Singularities
                               ' Random values stay whole and within -100..0. A conjugated
                               ' singularity's imaginary part is the negative of its partner's.
                               Assert.InRange(s.Real, -100, 0)
                               Assert.Equal(System.Math.Round(s.Real), s.Real)
                               If s.IsConjugated Then Assert.Equal(-s.Conjugate.Imaginary, s.Imaginary)
                           Next
                           ' Picking the function again fills the list view with its
                           ' singularities, whose image indexes are checked in order of addition.
                           Pick(w, fn)
                           Assert.Equal({6, 7, 8, 9}, w.ListViewSubItems.Items.Cast(Of ListViewItem)().Select(Function(i) i.ImageIndex).ToArray())
                       End Sub)
    End Sub

    ' The function, then its singularity, picked in the tree; a conjugated zero's node is its own.
    <Fact>
    Public Sub RemoveAndClearSingularitiesOfThePickedFunction()
        ' The function gets a pole at -10, a zero at -20, and conjugated zeros at -30 ± 5j,
        ' created directly through the window's private methods.
        WithMainWindow(Sub(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           Dim pole As Singularity = Sing(w, -10, False, fn)
                           Sing(w, -20, True, fn)
                           Dim conj As Singularity = CType(Run(w, "CreateConjugatedSings", -30.0F, 5.0F, True, fn), Singularity)
                           Pick(w, fn)
                           Pick(w, pole)
                           ' RemoveSing removes the picked singularity from its function and moves
                           ' its node to the bin.
                           w.RemoveSing()
                           Assert.False(fn.Contains(pole))
                           Assert.Same(Field(Of TreeNode)(w, "tnRecycleBin"), Node(w, pole).Parent)
                           ' ClearSings removes what is left: the zero and the conjugated pair,
                           ' whose shared node also goes to the bin, leaving no child nodes.
                           w.ClearSings()
                           Assert.Equal(0, fn.SingCount)
                           Assert.Same(Field(Of TreeNode)(w, "tnRecycleBin"), Node(w, conj).Parent)
                           Assert.Equal(0, Node(w, fn).Nodes.Count)
                       End Sub)
    End Sub

    <Fact>
    Public Sub SelectedSingularityJoinsThePickedFunction()
        ' The singularity is created on b. Picking a and then s makes a the target and s the
        ' selection for the menu item.
        WithMainWindow(Sub(w)
                           Dim a As LaplaceFunction = NewLaplace(w)
                           Dim b As LaplaceFunction = NewLaplace(w)
                           Dim s As Singularity = Sing(w, -10, False, b)
                           Pick(w, a)
                           Pick(w, s)
                           w.ToolStripMenuItemAddSelectedSingToFunction.PerformClick()
                           ' After the item, a contains s and s's node sits under a's node.
                           Assert.True(a.Contains(s))
                           Assert.Same(Node(w, a), Node(w, s).Parent)
                       End Sub)
    End Sub

    ' Its graphs leave the module visor and the complex plane; another function's plane graph stays.
    <Fact>
    Public Sub RemoveLaplaceFunctionMovesThePickedOneToTheBin()
        ' The kept function is only on the complex plane, while the second is on both the module
        ' visor and the plane, and is the one picked for removal.
        WithMainWindow(Sub(w)
                           Dim kept As LaplaceFunction = NewLaplace(w)
                           w.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.PerformClick()
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           w.ToolStripMenuItemAddFn2Graph.PerformClick()
                           w.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.PerformClick()
                           Dim t As Timer = AnswerYes()
                           w.RemoveLaplaceFunctionToolStripMenuItem.PerformClick()
                           t.Stop()
                           Assert.Same(Field(Of TreeNode)(w, "tnRecycleBin"), Node(w, fn).Parent)
                           Assert.Equal(0, Field(Of VisorXYAdvanced)(w, "intVisorM").GraphCount)
                           Dim plane As VisorComplexPlain = Field(Of VisorComplexPlain)(w, "intVisor2CP")
                           ' The plane keeps just one graph, the kept function's, so removal takes
                           ' only the removed function's graphs.
                           Assert.Equal(1, plane.GraphCount)
                           Assert.True(plane.Contains(kept))
                       End Sub)
    End Sub

    ' A pole moved from -10 to -100 moves the Bode corner (|A| at 100 Hz from about 10 to 71).
    <Fact>
    Public Sub EditingASingularityRecomputesThePlot()
        ' With gain 100 the module at x = 100 is 100/√(1+(100/10)²) ≈ 9.95. Moving the pole to
        ' -100 gives 100/√2 ≈ 70.7, with no menu call between.
        WithMainWindow(Sub(w)
                           Bode(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           Dim pole As Singularity = Sing(w, -10, False, fn)
                           Pick(w, fn)
                           w.ToolStripMenuItemAddFn2Graph.PerformClick()
                           Assert.InRange(At(Data(w, fn), 100).Module, 9, 11)
                           pole.Real = -100
                           Assert.InRange(At(Data(w, fn), 100).Module, 68, 73)
                       End Sub)
    End Sub

    <Fact>
    Public Sub AddFunctionToGraphPlotsThePickedFunction()
        ' The default scan starts at -10, so the first sample of x^2 is at -10 with module 100.
        ' The function's graph becomes the module visor's current one.
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = Plot(w, "x^2")
                           Dim d As PointC() = Data(w, fn)
                           Assert.Equal(-10.0, d.First().Abscissa, 3)
                           Assert.Equal(100.0, At(d, -10).Module, 1)
                           Assert.Equal(Field(Of Dictionary(Of FunctionBase, GraphOfVisorSimple))(w, "htblfnGoV")(fn), Field(Of VisorXYAdvanced)(w, "intVisorM").CurrentGoV)
                       End Sub)
    End Sub

    ' A = 100000/((1+z/1000)(1+z/100000)) in Bode: -45 degrees at 1 kHz, -90 at 10 kHz.
    <Fact>
    Public Sub PhaseGraphOfThePickedFunction()
        ' Two poles at -1000 and -100000. The phase sums -atan(x/1000) and -atan(x/100000): -45 -
        ' 0.57 ≈ -45.6 at 1000, and -84.3 - 5.7 ≈ -90 at 10000.
        WithMainWindow(Sub(w)
                           Bode(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           Sing(w, -1000, False, fn)
                           Sing(w, -100000, False, fn)
                           Pick(w, fn)
                           w.ToolStripMenuItemAddFunctionToPhaseGraph.PerformClick()
                           Assert.True(Field(Of Dictionary(Of FunctionBase, GraphOfVisorSimple))(w, "htblfnGoVP").ContainsKey(fn))
                           ' Phase in degrees from Atan2 of the imaginary and real parts of the
                           ' sample nearest x.
                           Dim deg As Func(Of Double, Double) = Function(x) System.Math.Atan2(At(Data(w, fn), x).Imaginary, At(Data(w, fn), x).Real) * 180 / System.Math.PI
                           Assert.InRange(deg(1000), -49, -41)
                           Assert.InRange(deg(10000), -93, -87)
                       End Sub)
    End Sub

    <Fact>
    Public Sub LaplaceFunctionGoesToTheComplexPlane()
        ' Adding the picked Laplace function to the complex plane gives that visor one graph.
        WithMainWindow(Sub(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           Sing(w, -10, False, fn)
                           Pick(w, fn)
                           w.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.PerformClick()
                           Assert.Equal(1, Field(Of VisorComplexPlain)(w, "intVisor2CP").GraphCount)
                       End Sub)
    End Sub

    ' The module visor clicked, its graph picked in the list, Graphs > Remove Graph, Yes;
    ' Save then writes no function, and the function can be plotted again.
    <Fact>
    Public Sub RemoveGraphTakesThePickedCurve()
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = Plot(w, "x")
                           Dim visor As VisorXYAdvanced = Field(Of VisorXYAdvanced)(w, "intVisorM")
                           Dim calc As AutoSystemCalc = CType(Field(Of Dictionary(Of FunctionBase, MidRange.BasicSystemCalc))(w, "htblfnSysC")(fn), AutoSystemCalc)
                           ' Selecting the visor lists its graphs, and selecting the first row
                           ' makes it the graph that ToolStripMenuItem5 removes.
                           w.onSelectItm(visor, EventArgs.Empty)
                           w.ListViewSubItems.Items(0).Selected = True
                           Dim t As Timer = AnswerYes()
                           w.ToolStripMenuItem5.PerformClick()
                           t.Stop()
                           Assert.Equal(0, visor.GraphCount)
                           Dim changes As Integer = 0
                           ' After removal, a fresh Storage on the calc raises no DataChanged on
                           ' the visor, so the calc is no longer bound to it.
                           AddHandler visor.DataChanged, Sub() changes += 1
                           calc.Storage()
                           Assert.Equal(0, changes)
                           Dim path As String = System.IO.Path.GetTempFileName()
                           ' saveXml writes an empty file to the temporary path, and the file is
                           ' deleted after reading.
                           Run(w, "saveXml", path)
                           Assert.Equal("", System.IO.File.ReadAllText(path))
                           System.IO.File.Delete(path)
                           Pick(w, fn)
                           ' Picked and added again, the function gets a graph back, and x reads 5
                           ' at x = 5.
                           w.ToolStripMenuItemAddFn2Graph.PerformClick()
                           Assert.Equal(1, visor.GraphCount)
                           Assert.Equal(5.0, At(Data(w, fn), 5).Module, 1)
                       End Sub)
    End Sub

    <Fact>
    Public Sub RunRecomputesTheCurvesOverTheScan()
        ' Narrowing the main scanner to 0..5 and pressing Run recomputes the curve. The samples
        ' then start at 0 and end between 4.9 and 5.
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = Plot(w, "x")
                           Dim scan As MidRange.AdvancedSingleScanner = Field(Of MidRange.AdvancedSingleScanner)(w, "MainScanner")
                           scan.Range = New RangeF(0, 5)
                           w.ToolStripButtonRun.PerformClick()
                           Assert.Equal(0.0, Data(w, fn).Min(Function(p) p.Abscissa), 3)
                           Assert.InRange(Data(w, fn).Max(Function(p) p.Abscissa), 4.9, 5)
                       End Sub)
    End Sub

    ' After a Run the curves share the scan; Adjust must still rescan each over the range the
    ' visor showed.
    <Fact>
    Public Sub AdjustAnalysisRecomputesOverTheVisorRange()
        ' Both curves are scanned by Run; then the module visor is set to 1..100, and Adjust
        ' rescans each over 1 to about 100.
        WithMainWindow(Sub(w)
                           Dim fns As [Function]() = {Plot(w, "x^2"), Plot(w, "2*x+1")}
                           w.ToolStripButtonRun.PerformClick()
                           Field(Of VisorXYAdvanced)(w, "intVisorM").XRange = New RangeF(1, 100)
                           w.ToolStripButtonAdjustAnalisys.PerformClick()
                           For Each fn As [Function] In fns
                               Dim d As PointC() = Data(w, fn)
                               Assert.Equal(1.0, d.Min(Function(p) p.Abscissa), 3)
                               Assert.InRange(d.Max(Function(p) p.Abscissa), 99, 100)
                           Next
                       End Sub)
    End Sub

    ' Others > Scan > Main Scanner in the grid; range and points reach visors and curves.
    <Fact>
    Public Sub MainScannerRangeAndPointsReachVisorsAndCurves()
        ' Picking the main scanner puts its descriptor in the property grid. Setting Range and
        ' Points there moves the phase visor's X maximum to 1000 and gives the curve 256 samples
        ' from 1.
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = Plot(w, "x")
                           Pick(w, Field(Of MidRange.AdvancedSingleScanner)(w, "MainScanner"))
                           Dim grid As ScannerPropertiesDescriptor = CType(w.PropertyGrid1.SelectedObject, ScannerPropertiesDescriptor)
                           grid.Range = New RangeF(1, 1000)
                           grid.Points = 256
                           Assert.Equal(1000.0F, Field(Of VisorXYAdvanced)(w, "intVisorP").XRange.Max)
                           Assert.Equal(256, Data(w, fn).Length)
                           Assert.Equal(1.0, Data(w, fn).Min(Function(p) p.Abscissa), 3)
                       End Sub)
    End Sub

    ' A visor lists its graphs; a graph picked in the list goes to the grid and enables Remove.
    <Fact>
    Public Sub SelectingAVisorListsItsGraphs()
        ' A visor picked goes to the grid and lists its graphs by name. A graph picked in that
        ' list replaces it in the grid, and axis properties passed to onSelectItm go straight to
        ' the grid.
        WithMainWindow(Sub(w)
                           Plot(w, "x")
                           Dim visor As VisorXYAdvanced = Field(Of VisorXYAdvanced)(w, "intVisorM")
                           w.onSelectItm(visor, EventArgs.Empty)
                           Assert.Same(visor, w.PropertyGrid1.SelectedObject)
                           Assert.Equal(visor.CurrentGoV.Name, w.ListViewSubItems.Items(0).Text)
                           w.ListViewSubItems.Items(0).Selected = True
                           Assert.Same(visor.CurrentGoV, w.PropertyGrid1.SelectedObject)
                           w.onSelectItm(visor.YAxisProperties, EventArgs.Empty)
                           Assert.Same(visor.YAxisProperties, w.PropertyGrid1.SelectedObject)
                       End Sub)
    End Sub

    ' In Bode the module axis is dB; set Linear, A reads 100000 at DC on the axis.
    <Fact>
    Public Sub AxisTypeLinearShowsTheGainItself()
        ' Gain 100000 with one pole at -1000. With a linear axis, the Y range's maximum lands
        ' within 1% of 100000, the gain at DC.
        WithMainWindow(Sub(w)
                           Bode(w)
                           Dim fn As LaplaceFunction = NewLaplace(w)
                           fn.Real = 100000
                           Sing(w, -1000, False, fn)
                           Pick(w, fn)
                           w.ToolStripMenuItemAddFn2Graph.PerformClick()
                           Dim visor As VisorXYAdvanced = Field(Of VisorXYAdvanced)(w, "intVisorM")
                           visor.YAxisProperties.AxisType = garviTor.EAxisType.Linear
                           Assert.InRange(visor.YRange.Max, 99000.0F, 101000.0F)
                       End Sub)
    End Sub
End Class
