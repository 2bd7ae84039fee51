Imports System.Reflection
Imports System.Windows.Forms
Imports CYSANEX.Math
Imports CYSANEX.Test
Imports CYSANEX.TopLevel.Parsing
Imports Microsoft.Samples.DirectX.UtilityToolkit
Imports Xunit

Public Class CYSANEXTestTests
    ' The main window as Main builds it, with the stand-in framework, shown so that Load runs.
    Friend Shared Sub WithMainWindow(ByVal job As Action(Of FormBodeViewer))
        ' Show returns at once, so the job runs on the test thread. The Finally closes the window
        ' even when an assertion throws; Close on a form shown with Show also disposes it, which
        ' the first test checks. The Framework is disposed only after the window has closed.
        Using fw As New Framework()
            Dim f As New FormBodeViewer(fw)
            f.Show()
            Try
                job(f)
            Finally
                f.Close()
            End Try
        End Using
    End Sub

    ' A private field of the window; a WithEvents field is a property.
    Friend Shared Function Field(Of T)(ByVal o As Object, ByVal name As String) As T
        Const flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The property is looked up first. If neither a property nor a field has this name,
        ' GetField gives Nothing and the call throws. A value of another type makes CType throw.
        Dim p As PropertyInfo = o.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return CType(p.GetValue(o), T)
        Return CType(o.GetType().GetField(name, flags).GetValue(o), T)
    End Function

    Friend Shared Function Texts(ByVal nodes As TreeNodeCollection) As String()
        ' Node captions in tree order, so Assert.Equal compares the arrays element by element.
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub StartLoadsTreeVisorsAndToolbarsThenCloses()
        Dim f As FormBodeViewer = Nothing
        WithMainWindow(Sub(w)
                           f = w
                           Assert.Equal({"Functions", "Parameters", "Others"}, Texts(w.TreeViewItems.Nodes))
                           ' Index 2 is "Others". Nodes("Visors") looks a child up by its key
                           ' (Name), not by its caption.
                           Dim others As TreeNode = w.TreeViewItems.Nodes(2)
                           Assert.Equal({"Module Visor", "Phase Visor", "Complex Plane Visor"}, Texts(others.Nodes("Visors").Nodes))
                           Assert.Contains("Rootfinding", Texts(others.Nodes))
                           Assert.Equal({"Module", "Phase", "Complex Plane", "3D Graph"}, w.TabControlViewer.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray())
                           Assert.Equal(0, w.ToolStripComboBoxMainOptions.SelectedIndex)
                           Assert.Same(w.TabPage3DGraph, w.FullD3DControl1.Parent)
                       End Sub)
        ' f is kept outside the lambda so the window can be checked after WithMainWindow has
        ' closed it.
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub BodeAndLinearModesSetTheAxesAndScan()
        WithMainWindow(Sub(w)
                           ' The visor's private field is read by reflection; both modes below
                           ' change this same object.
                           Dim visorM As GraphicsObjects.VisorXYAdvanced = Field(Of GraphicsObjects.VisorXYAdvanced)(w, "intVisorM")
                           ' Bode mode uses a logarithmic X axis from 0.1 to 1e6 and a decibel Y
                           ' axis and disables the second demos button. Linear mode turns the axes
                           ' and the button back.
                           w.BodeSettings()
                           Assert.Equal(garviTor.EAxisType.Logarithmic, visorM.XAxisProperties.AxisType)
                           Assert.Equal(garviTor.EAxisType.Decibell, visorM.YAxisProperties.AxisType)
                           Assert.Equal(0.1F, visorM.XRange.Min)
                           Assert.Equal(1000000.0F, visorM.XRange.Max)
                           Assert.False(w.ToolStripDropDownButtonDemos2.Enabled)
                           w.LinearSettings()
                           Assert.Equal(garviTor.EAxisType.Linear, visorM.YAxisProperties.AxisType)
                           Assert.Equal(-10.0F, visorM.XRange.Min)
                           Assert.Equal(12.0F, visorM.YRange.Max)
                           Assert.True(w.ToolStripDropDownButtonDemos2.Enabled)
                       End Sub)
    End Sub

    <Fact>
    Public Sub SplitButtonMovesTheTabsAndBack()
        WithMainWindow(Sub(w)
                           ' The first click moves the Phase page out of the viewer, puts the
                           ' Complex Plane page in the main tab control and shows the split view.
                           ' The second click returns both pages.
                           w.ToolStripButtonSplitGraph.PerformClick()
                           Assert.DoesNotContain(w.TabPagePhase, w.TabControlViewer.TabPages.Cast(Of TabPage)())
                           Assert.Contains(w.TabPageCP, w.TabControlMain.TabPages.Cast(Of TabPage)())
                           Assert.True(w.SplitContainerViewerSplit.Visible)
                           w.ToolStripButtonSplitGraph.PerformClick()
                           Assert.Contains(w.TabPagePhase, w.TabControlViewer.TabPages.Cast(Of TabPage)())
                           Assert.Contains(w.TabPageCP, w.TabControlViewer.TabPages.Cast(Of TabPage)())
                       End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheFormAndReshowsItAfterClose()
        WithMainWindow(Sub(w)
                           w.AboutToolStripMenuItem.PerformClick()
                           Dim about As SecundaryForms.FrmAbout = Field(Of SecundaryForms.FrmAbout)(w, "frmAbout")
                           Assert.True(about.Visible)
                           about.Close()
                           Assert.False(about.Visible)
                           w.AboutToolStripMenuItem.PerformClick()
                           ' Reopening gives the same instance, because closing About only hid it.
                           Assert.Same(about, Field(Of SecundaryForms.FrmAbout)(w, "frmAbout"))
                           Assert.True(about.Visible)
                           about.Dispose()
                       End Sub)
    End Sub

    ' Shows z in the 3D view as the Show 3D button does, and returns the sampled matrix.
    Private Shared Function Show3D(ByVal w As FormBodeViewer, ByVal fn As FunctionBase) As Visor3D
        Dim d3d As Visor3D = w.FullD3DControl1.d3dObj
        ' Module is set before showing, so the matrix holds |f(z)|. SelectItm selects the
        ' function, and the button click then samples it.
        d3d.ComplexValueShowed = ComplexTarget.Module
        w.SelectItm(fn, Nothing)
        w.ToolStripButtonShow3D.PerformClick()
        Return d3d
    End Function

    <Fact>
    Public Sub Show3DSamplesTheModuleOverTheArea()
        WithMainWindow(Sub(w)
                           Dim m As Double(,) = Show3D(w, FunctionManager.Add("z")).ComplexPlainMatrix
                           ' An upper bound of 64 means 65 samples per side. For f(z) = z, the
                           ' corner value 14.142 = |10 + 10j| means the area runs from -10 to 10
                           ' on both axes, and the middle index 32 falls on z = 0.
                           Assert.Equal(64, m.GetUpperBound(0))
                           Assert.Equal(64, m.GetUpperBound(1))
                           Assert.Equal(14.142, m(0, 0), 3)
                           Assert.Equal(14.142, m(64, 64), 3)
                           Assert.Equal(0.0, m(32, 32), 6)
                       End Sub)
    End Sub

    <Fact>
    Public Sub Shown3DFunctionIsResampledWhenItChanges()
        WithMainWindow(Sub(w)
                           Dim fn As [Function] = FunctionManager.Add("z")
                           Dim d3d As Visor3D = Show3D(w, fn)
                           Dim grid As New FunctionPropertiesDescriptor(fn)
                           ' Setting the expression through the property descriptor makes the view
                           ' resample with no further click: the corner becomes |2·(10 + 10j)| =
                           ' 28.284.
                           grid.Expresion = "2*z"
                           Assert.Equal(28.284, d3d.ComplexPlainMatrix(0, 0), 3)
                       End Sub)
    End Sub

    <Fact>
    Public Sub LimitsTextSetsTheAreaAndResamples()
        WithMainWindow(Sub(w)
                           Dim d3d As Visor3D = Show3D(w, FunctionManager.Add("z"))
                           w.ToolStripComboBox3DLimits.Text = "-5;5"
                           ' The handler is called directly with Enter, because setting Text alone
                           ' does not run it. The corner value 7.071 = |5 + 5j| shows that the
                           ' single range "-5;5" was applied to both axes, not only X.
                           GetType(FormBodeViewer).GetMethod("ToolStripComboBox3DLimits_TextChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {w.ToolStripComboBox3DLimits, New KeyEventArgs(Keys.Enter)})
                           Assert.Equal(-5.0F, d3d.AnalisysArea.XRange.Min)
                           Assert.Equal(7.071, d3d.ComplexPlainMatrix(64, 64), 3)
                       End Sub)
    End Sub

    ' The close box, or Esc while the 3D control has the keys, puts the control back.
    <Fact>
    Public Sub FullScreenMovesThe3DControlOutAndBack()
        WithMainWindow(Sub(w)
                           ' X1 moves the 3D control into a full-screen form, and closing that
                           ' form puts the control back in its tab page.
                           w.ToolStripMenuItemX1.PerformClick()
                           Dim full As Form = w.FullD3DControl1.FindForm()
                           Assert.IsType(Of SecundaryForms.FrmFullScreen)(full)
                           full.Close()
                           Assert.Same(w.TabPage3DGraph, w.FullD3DControl1.Parent)
                           w.ToolStripMenuItemX2.PerformClick()
                           ' &H100 is the key-down message, with Escape in wParam.
                           ' ProcessKeyMessage is protected, so it is called by reflection to
                           ' deliver the key without a real keyboard.
                           Dim esc As Message = Message.Create(w.FullD3DControl1.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero)
                           GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w.FullD3DControl1, New Object() {esc})
                           Assert.Same(w.TabPage3DGraph, w.FullD3DControl1.Parent)
                       End Sub)
    End Sub

    <Fact>
    Public Sub MorePointsResizeTheMatrixAndResample()
        WithMainWindow(Sub(w)
                           Dim d3d As Visor3D = Show3D(w, FunctionManager.Add("z"))
                           ' The upper bound equals NumberOfPoints, so there are N + 1 samples per
                           ' side. The corner value stays 14.142, so the area does not change.
                           d3d.NumberOfPoints = 101
                           Assert.Equal(101, d3d.ComplexPlainMatrix.GetUpperBound(0))
                           Assert.Equal(14.142, d3d.ComplexPlainMatrix(101, 101), 3)
                       End Sub)
    End Sub
End Class
