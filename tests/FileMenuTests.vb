Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.Test
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Parsing
Imports Xunit

' File menu and Clear Functions, through the methods their menu handlers call.
Public Class FileMenuTests
    ''' <summary>
    ''' Calls a private instance method by name, choosing the overload by the runtime types of args.
    ''' Arguments must therefore have the exact parameter types, which is why Single literals such
    ''' as 1000.0F are used. A Nothing argument would throw in a.GetType().
    ''' </summary>
    Private Shared Function Run(ByVal w As FormBodeViewer, ByVal name As String, ParamArray args() As Object) As Object
        Dim types As Type() = args.Select(Function(a) a.GetType()).ToArray()
        Return GetType(FormBodeViewer).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, types, Nothing).Invoke(w, args)
    End Function

    ''' <summary>
    ''' Reads the window's private TreeNode field of that name, here a group node of the function
    ''' tree.
    ''' </summary>
    Private Shared Function Group(ByVal w As FormBodeViewer, ByVal name As String) As TreeNode
        Return CYSANEXTestTests.Field(Of TreeNode)(w, name)
    End Function

    ''' <summary>
    ''' The window's private map from each plotted function to its graph; its keys show what openXml
    ''' plotted.
    ''' </summary>
    Private Shared Function Plotted(ByVal w As FormBodeViewer) As Dictionary(Of FunctionBase, GraphicsObjects.GraphOfVisorSimple)
        Return CYSANEXTestTests.Field(Of Dictionary(Of FunctionBase, GraphicsObjects.GraphOfVisorSimple))(w, "htblfnGoV")
    End Function

    ' A parseable and a Laplace function, both plotted.
    Private Shared Function AddTwo(ByVal w As FormBodeViewer, ByVal sq As String, ByVal lap As String) As FunctionBase()
        ' Registers x^2+1 under the given name, lists it in the window, then plots it.
        Dim fn As [Function] = FunctionManager.Add("x^2+1", sq)
        Run(w, "AddFunction", fn)
        Run(w, "AddFn2Graph", fn)
        ' Run returns Object, so the Laplace function is cast before singularities are attached to
        ' it.
        Dim lf As LaplaceFunction = CType(Run(w, "CreateLaplaceFunction", lap, 1000.0F), LaplaceFunction)
        Run(w, "CreateSing", -10.0F, 0.0F, False, lf)
        Run(w, "CreateConjugatedSings", -100.0F, 50.0F, False, lf)
        Run(w, "AddFn2Graph", lf)
        Return {fn, lf}
    End Function

    <Fact>
    Public Sub SavedFunctionsOpenBackWithNamesAndValues()
        ' GetTempFileName creates an empty file that saveXml overwrites; it is deleted only when
        ' the test completes.
        Dim path As String = System.IO.Path.GetTempFileName()
        Dim saved As FunctionBase() = Nothing
        CYSANEXTestTests.WithMainWindow(Sub(w)
                                            saved = AddTwo(w, "FileSq", "FileLap")
                                            Run(w, "saveXml", path)
                                        End Sub)
        ' As after a fresh start: the saved names are free again in the Functions namespace.
        garviTor.NameSpaceManager.Add("FileMenuTests")
        ' The old objects stay usable after the move; saved(1) is evaluated below to compare the
        ' reopened Laplace function.
        For Each f As FunctionBase In saved
            f.NameSpace = "FileMenuTests"
        Next
        CYSANEXTestTests.WithMainWindow(Sub(w)
                                            Run(w, "openXml", path)
                                            ' Single throws unless exactly one plotted key is of
                                            ' each type, so this also checks that openXml plotted
                                            ' one of each.
                                            Dim fn As [Function] = CType(Plotted(w).Keys.Single(Function(f) TypeOf f Is [Function]), [Function])
                                            Dim lf As LaplaceFunction = CType(Plotted(w).Keys.Single(Function(f) TypeOf f Is LaplaceFunction), LaplaceFunction)
                                            Assert.Equal({"FileSq"}, CYSANEXTestTests.Texts(Group(w, "tnParseableFn").Nodes))
                                            Assert.Equal({"FileLap"}, CYSANEXTestTests.Texts(Group(w, "tnLaplaceFn").Nodes))
                                            Assert.Equal(2, Group(w, "tnLaplaceFn").Nodes(0).Nodes.Count)
                                            Assert.Equal("x^2+1", fn.Expresions(0))
                                            Assert.Equal(5.0, fn.Calc(2.0).Real, 9)
                                            Assert.Equal(saved(1).Calc(20.0).Real, lf.Calc(20.0).Real, 6)
                                            ' At 0 the reopened function reads 1000, the value
                                            ' passed to CreateLaplaceFunction.
                                            Assert.Equal(1000.0, lf.Calc(0.0).Real, 6)
                                        End Sub)
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub OpenRefusesOtherFilesWithAMessage()
        Dim path As String = System.IO.Path.GetTempFileName()
        CYSANEXTestTests.WithMainWindow(Sub(w)
                                            ' Two rejected inputs: text that is not XML, and
                                            ' well-formed XML with a different root element.
                                            For Each text As String In {"plain text", "<?xml version=""1.0""?><Other />"}
                                                File.WriteAllText(path, text)
                                                Run(w, "openXml", path)
                                                Assert.StartsWith("Not a functions file", w.ToolStripStatusLabel1.Text)
                                                ' A refused file must leave both function groups
                                                ' empty.
                                                Assert.Equal(0, Group(w, "tnParseableFn").Nodes.Count + Group(w, "tnLaplaceFn").Nodes.Count)
                                            Next
                                        End Sub)
        File.Delete(path)
    End Sub

    ' Each removal asks Yes/No: a timer answers Yes on the message box, as a user would.
    <Fact>
    Public Sub ClearFunctionsAndNewEmptyBothGroups()
        CYSANEXTestTests.WithMainWindow(Sub(w)
                                            Dim answers As Integer
                                            ' This is the Windows Forms Timer, so Tick runs on the
                                            ' UI thread while a modal message box pumps messages,
                                            ' polling every 20 ms.
                                            Dim T As New Timer With {.Interval = 20}
                                            AddHandler T.Tick, Sub()
                                                                   ' ToArray takes a snapshot, because answering a box
                                                                   ' closes it and changes OpenForms during the loop.
                                                                   For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                                                       If frm.GetType().Name = "MessageBoxForm" Then answers += 1 : frm.DialogResult = DialogResult.Yes
                                                                   Next
                                                               End Sub
                                            T.Start()
                                            AddTwo(w, "ClearSq", "ClearLap")
                                            ' A third function is added, so Clear Functions asks
                                            ' three times, as the asserted count of answers shows.
                                            Run(w, "CreateFunction")
                                            w.ClearFunctionToolStripMenuItem.PerformClick()
                                            Assert.Equal(3, answers)
                                            Assert.Equal(0, Group(w, "tnParseableFn").Nodes.Count + Group(w, "tnLaplaceFn").Nodes.Count)
                                            Assert.Empty(Plotted(w))
                                            ' Clearing must also remove the graphs from the visor,
                                            ' not only the tree nodes and the plotted map.
                                            Assert.Equal(0, CYSANEXTestTests.Field(Of GraphicsObjects.VisorXYAdvanced)(w, "intVisorM").GraphCount)
                                            AddTwo(w, "NewSq", "NewLap")
                                            ' The timer is still running here, so any Yes/No asked
                                            ' by New is answered too; it stops only afterwards.
                                            w.NewToolStripMenuItem.PerformClick()
                                            T.Stop()
                                            Assert.Equal(0, Group(w, "tnParseableFn").Nodes.Count + Group(w, "tnLaplaceFn").Nodes.Count)
                                        End Sub)
    End Sub
End Class
