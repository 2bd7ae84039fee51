Imports CYSANEX.Math
Imports MidRange
Imports GraphicsObjects
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Laplace
Imports Visor3D
Imports CYSANEX.controls
Imports Mathematics.Algebra
Imports CYSANEX.TopLevel.Forms
Imports GraphicsUtilities
Imports GraphicsObjects.Visuals
Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form
#Region "Onload"
    Private Sub FormBodeViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The maps must exist before InitilalizeTreeView, because AddSubNode writes into them.
        htblNodeObj = New Dictionary(Of System.Windows.Forms.TreeNode, Object)()
        htblListItmObj = New Dictionary(Of ListViewItem, Object)()
        htblObjNode = New Dictionary(Of Object, System.Windows.Forms.TreeNode)()
        htblfnGoV = New Dictionary(Of FunctionBase, GraphOfVisorSimple)()
        htblfnGoVP = New Dictionary(Of FunctionBase, GraphOfVisorSimple)()
        htblfnSysC = New Dictionary(Of FunctionBase, BasicSystemCalc)()
        MainScanner = New AdvancedSingleScanner
        MainScanner.NumberOfPoints = 128
        VisorCtlMod1 = New VisorCtl()
        VisorCtlPH1 = New VisorCtl()
        VisorCtlMod2 = New VisorCtl()
        VisorCtlPH2 = New VisorCtl()
        VisorCtlCP = New VisorCtl()
        TabPageModule.Controls.Add(VisorCtlMod1)
        TabPagePhase.Controls.Add(VisorCtlPH1)
        TabPageCP.Controls.Add(VisorCtlCP)
        SplitContainerViewerSplit.Panel1.Controls.Add(VisorCtlMod2)
        SplitContainerViewerSplit.Panel2.Controls.Add(VisorCtlPH2)
        VisorCtlMod1.Dock = DockStyle.Fill
        VisorCtlMod2.Dock = DockStyle.Fill
        VisorCtlPH1.Dock = DockStyle.Fill
        VisorCtlPH2.Dock = DockStyle.Fill
        VisorCtlCP.Dock = DockStyle.Fill
        intVisorM = New VisorXYAdvanced(VisorCtlMod1)
        intVisorP = New VisorXYAdvanced(VisorCtlPH1)
        intVisor2CP = New VisorComplexPlain(VisorCtlCP)
        intVisor2CP.RenderControl = VisorCtlCP
        SplitGraph()

        ToolStripComboBoxMainOptions.Items.Add("Linear Analisys")
        ToolStripComboBoxMainOptions.Items.Add("Bode Analisys")
        ToolStripButtonShowExpresionEditor.Enabled = False
        FillExpresionEditor()
        If intDemoLoaded = DemoLoaded.Linear Then
            LinearSettings()
            ToolStripComboBoxMainOptions.SelectedIndex = 0
        Else
            BodeSettings()
            ToolStripComboBoxMainOptions.SelectedIndex = 1
        End If
        ComplexPlainSettings()
        ZoomToolBar = New ZoomToolStrip(intVisorM, ToolStripContainer1)
        ZoomToolBar.Visible = False
        ZoomToolBar.Container.Location = New Point(0, 25)

        RLToolBar = New RLStripToolBar(intVisor2CP, ToolStripContainer1)
        RLToolBar.Container.Location = New Point(0, 25)
        RLToolBar.Visible = False

        ParamToolBar = New ParametricsToolStripBar(ToolStripContainer1)
        ParamToolBar.Location = New Point(0, 25)
        ParamToolBar.Visible = False

        CursorToolBar = New CursorToolStripBar(intVisorM, ToolStripContainer1)
        CursorToolBar.Container.Location = New Point(0, 25)
        CursorToolBar.Visible = False

        FFTToolBar = New FFTToolStripBar(intVisorP, ToolStripContainer1)
        FFTToolBar.Container.Location = New Point(0, 25)
        FFTToolBar.Visible = False
        FFTToolBar.TimeVisor = intVisorM
        'Applies disables
        If intDemoLoaded <> DemoLoaded.Linear AndAlso disableRootFinding Then

        Else
            ' The root finder toolbar exists only in the linear demo or when root finding is
            ' allowed; the tree and other code must check FRToolBar for Nothing.
            FRToolBar = New FindRootToolStripBar(intVisorM, ToolStripContainer1)
            FRToolBar.Container.Location = New Point(0, 25)

        End If

        ' The tree is built after every toolbar, because it links nodes to CursorToolBar,
        ' ParamToolBar.Scanner, FFTToolBar.FFTSpectrum and FRToolBar.RootFinderObject.
        InitilalizeTreeView()
        DisableRemoveButtons()
        InitilizeSubMenus()
        FullD3DControl1.BackColor = Color.FromArgb(45, 50, 170)
        AddHandler intVisorM.Selected, AddressOf onSelectItm
        AddHandler intVisorP.Selected, AddressOf onSelectItm
        AddHandler intVisor2CP.Selected, AddressOf onSelectItm
        AddHandler FullD3DControl1.d3dObj.VisorChange, AddressOf On3DVisor_change
        AddHandler FullD3DControl1.d3dObj.VisorLimitsChange, AddressOf On3DVisor_change
        AddHandler garviTor.MessageManager.SendMessage, AddressOf OnMessageReicived
        AddHandler Parser.FunctionsChanged, AddressOf OnParamChanged
        AddHandler Parser.ParamsChanged, AddressOf OnParamChanged
        If frameWork IsNot Nothing Then

            ' The flag stays True only while the 3D frame work is initialized and the limits box
            ' text is written.
            Disable3DLimitChange = True
            FullD3DControl1.frameWork = frameWork
            FullD3DControl1.InitializeApplication()
            ToolStripComboBox3DLimits.Text = intD3DManager.AnalisysArea.XRange.ToString()
            Disable3DLimitChange = False
        End If
    End Sub
    Private Sub FillExpresionEditor()
        cbItmMathFn = New WordItemBase("Built IN Functions", "Built IN Functions")
        cbItmMathFn.Icon = New System.Drawing.Icon(Me.GetType(), "F.ico")

        For Each bnInFn As BuitlInFunctionContainer In CYSANEX.TopLevel.Parsing.Parser.BuiltInFunctions
            ' Operators are left out of the function list; their symbols are added as editor keys
            ' below.
            If bnInFn.OperatorType <> BuitlInFunctionContainer.EOperatorType.Operator Then
                cbItmMathFn.Add(bnInFn.FunctionExpresionOperator, bnInFn)
            End If
        Next
        FormPropertyEditorUI.Editor.AddItem(cbItmMathFn)

        ' The same field is reused for the second group; the first group is already in the editor.
        cbItmMathFn = New WordItemBase("User Functions", "User Functions")
        cbItmMathFn.Icon = New System.Drawing.Icon(Me.GetType(), "fx.ico")
        cbItmMathFn.Add(CYSANEX.TopLevel.Parsing.Parser.KnownFuntions)
        FormPropertyEditorUI.Editor.AddItem(cbItmMathFn)

        Dim chrThams() As Char = {"+"c, "/"c, "-"c, "*"c}
        FormPropertyEditorUI.Editor.AddKeys(chrThams)

    End Sub
    Private Sub Form3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The 3D frame work is disposed when the form closes.
        If frameWork IsNot Nothing Then frameWork.Dispose()
    End Sub
    Private Sub InitilizeSubMenus()
        ToolStripMenuItemRootFinderToolBar.Enabled = Not disableRootFinding

    End Sub

    Public Sub LinearSettings()
        Try
            PreviousOption = 0
            ToolStripSplitButtonDemos1.Enabled = False
            ToolStripSplitButtonDemos3.Enabled = False
            ToolStripSplitButtonParametric.Enabled = True
            ToolStripDropDownButtonDemos2.Enabled = True

            ToolStripMenuItemVariableWidthPulse.Enabled = True
            ToolStripMenuItemParabolicFunction.Enabled = True
            ToolStripMenuItemRLCResonantCircuit.Enabled = True
            ToolStripMenuItemOrder5PolinomicFunction.Enabled = True

            MainScanner.TypeOfStep = AdvancedSingleScanner.TypeOfIncrement.Linear

            ' Arguments are maximum first, then minimum, the reverse of RangeF: SetXRanges(10,
            ' -10) gives RangeF(-10, 10).
            SetXRanges(10, -10)
            SetYRanges(12, -12)

            intVisorM.AutoResize = True
            intVisorM.AutoScale = True
            intVisorM.Name = "Module Visor"
            intVisorM.YAxisProperties.AxisType = EAxisType.Lineal
            intVisorM.YAxisProperties.AxisLabel = "Y"
            intVisorM.YAxisProperties.AxisUnit = "-"
            intVisorM.YAxisProperties.UnitIsVisible = False

            intVisorP.YAxisProperties.AxisType = EAxisType.AngulaPhasar
            intVisorP.XAxisProperties.AxisType = EAxisType.Logarithmic
            intVisorP.XAxisProperties.AxisLabel = "x"
            intVisorP.XAxisProperties.AxisUnit = "-"
            intVisorP.XAxisProperties.UnitIsVisible = False
            intVisorP.AutoResize = True
            intVisorP.Name = "Phase Visor"

            RefreshAll()
        Catch ex As Exception
            Log(ex.Message)
            Debugger.Break()
        End Try
    End Sub
    Public Sub BodeSettings()
        Try

            PreviousOption = 1
            ToolStripSplitButtonDemos1.Enabled = True
            ToolStripSplitButtonDemos3.Enabled = True
            ToolStripSplitButtonParametric.Enabled = True
            ToolStripDropDownButtonDemos2.Enabled = False

            ToolStripMenuItemVariableWidthPulse.Enabled = False
            ToolStripMenuItemParabolicFunction.Enabled = False
            ToolStripMenuItemRLCResonantCircuit.Enabled = True
            ToolStripMenuItemOrder5PolinomicFunction.Enabled = False

            ' The minimum stays above zero, since the frequency axes and the scan step become
            ' logarithmic.
            SetXRanges(1000000, 0.1)
            MainScanner.TypeOfStep = AdvancedSingleScanner.TypeOfIncrement.Logarthmic

            intVisorM.YRange = New RangeF(0.01, 1000)
            intVisorM.YAxisProperties.AxisType = EAxisType.Decibel
            intVisorM.YAxisProperties.AxisLabel = "T"
            intVisorM.YAxisProperties.AxisUnit = "[dB]"
            intVisorM.YAxisProperties.UnitIsVisible = True
            intVisorM.XAxisProperties.AxisType = EAxisType.Logarithmic
            intVisorM.XAxisProperties.AxisLabel = "f"
            intVisorM.XAxisProperties.AxisUnit = "[Hz]"
            intVisorM.XAxisProperties.UnitIsVisible = True
            intVisorM.AutoScale = True
            intVisorM.AutoResize = True


            intVisorP.YRange = New RangeF(0.01, 100)
            intVisorP.YAxisProperties.AxisType = EAxisType.AngulaPhasar
            intVisorP.XAxisProperties.AxisType = EAxisType.Logarithmic
            intVisorP.XAxisProperties.AxisLabel = "f"
            intVisorP.XAxisProperties.AxisUnit = "[Hz]"
            intVisorP.XAxisProperties.UnitIsVisible = True
            intVisorP.AutoResize = True
            RefreshAll()
        Catch ex As Exception
            Log(ex.Message)
            Debugger.Break()
        End Try
    End Sub

    Public Sub RefreshAll()
        'Refresh current Calculated Functions
        If ToolStripButtonAutoRefresh2D.Checked Then
            Dim intActFnIndx As Integer
            ' Each value is cast to AutoSystemCalc, so an entry of another BasicSystemCalc type
            ' would throw InvalidCastException here.
            For Each sysC As AutoSystemCalc In htblfnSysC.Values

                sysC.UseSharedScanner = True
                ' Only the first calculation is reset in a pass; all of them are switched to the
                ' shared scanner before storing.
                If intActFnIndx = 0 Then sysC.Reset()

                sysC.Storage()

                intActFnIndx += 1
            Next
        End If

    End Sub
    Public Sub ComplexPlainSettings()
        'Standards...

        intVisor2CP.XRange = New RangeF(-10000, 10000)
        intVisor2CP.YRange = New RangeF(-10000, 10000)
        intVisor2CP.XAxisProperties.AxisLabel = "s"
        intVisor2CP.XAxisProperties.AxisUnit = "[Hz]"
        intVisor2CP.XAxisProperties.UnitIsVisible = True

        intVisor2CP.YAxisProperties.AxisLabel = "f"
        intVisor2CP.YAxisProperties.AxisUnit = "[Hz]"
        intVisor2CP.YAxisProperties.UnitIsVisible = True
        intVisor2CP.AutoResize = True
        intVisor2CP.IsSimetrical = True
        intVisor2CP.Name = "Complex Plane Visor"
    End Sub
#End Region
    Public Sub SetYRanges(ByVal yMax As Single, ByVal yMin As Single)
        intVisorM.YRange = New RangeF(yMin, yMax)
        ' The phase visor gets the same Y range as the module visor.
        intVisorP.YRange = New RangeF(yMin, yMax)
    End Sub
    Public Sub SetXRanges(ByVal xMax As Single, ByVal xMin As Single)
        intVisorM.XRange = New RangeF(xMin, xMax)
        intVisorP.XRange = New RangeF(xMin, xMax)
        ' The main scanner gets the same range, so computed points cover exactly the visible X
        ' span.
        MainScanner.FinalValue = xMax
        MainScanner.InitialValue = xMin
    End Sub
#Region "Treeview"
#Region "Main Tree Object Pool Handle"

    Public Sub InitilalizeTreeView()
        tnFunctions = AddRootNode("Functions", 1)
        tnParams = AddRootNode("Parameters", 3)
        tnOthers = AddRootNode("Others", 15)

        tnVisors = AddSubNode(tnOthers, "Visors", 0)
        tnRL = AddSubNode(tnOthers, "Root Locus", 13)
        tnScan = AddSubNode(tnOthers, "Scan", 4)
        tnCursors = AddSubNode(tnOthers, "Cursors", CursorToolBar, 5)
        If FRToolBar IsNot Nothing Then tnRootFinding = AddSubNode(tnOthers, "Rootfinding", FRToolBar.RootFinderObject, 14)
        tnFFTObj = AddSubNode(tnOthers, "FFT", 6)
        tn3D = AddSubNode(tnOthers, "3D Graph", FullD3DControl1, 17)
        tnRecycleBin = AddSubNode(tnOthers, "Recycle Bin", 7)
        tnParseableFn = AddSubNode(tnFunctions, "Parseable Functions", 1)
        tnLaplaceFn = AddSubNode(tnFunctions, "Bode Functions", 2)
        tnSings = AddSubNode(tnParams, "Singularities", 12)
        AddSubNode(tnVisors, intVisorM, intVisorM.Name, 0)
        AddSubNode(tnVisors, intVisorP, intVisorP.Name, 0)
        AddSubNode(tnVisors, intVisor2CP, intVisor2CP.Name, 0)

        AddSubNode(tnScan, ParamToolBar.Scanner, "Parametrics Scanner", 4)
        AddSubNode(tnScan, MainScanner, "Main Scanner", 4)
        tnFFTSpectrum = AddSubNode(tnFFTObj, FFTToolBar.FFTSpectrum, "FFT Spectrum", 6)
        If intD3DManager IsNot Nothing Then AddSubNode(tn3D, intD3DManager, "3D Enviroment", 4)
        tnParamsControlled = AddSubNode(tnParams, "Controlled", 3)

        tnFunctions.Expand()
    End Sub
    Public Function AddRootNode(ByVal TreeNodeText As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        TN = TreeViewItems.Nodes.Add(TreeNodeText, TreeNodeText, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        Return TN
    End Function
    Public Function AddRootNode(ByVal TreeNodeText As String, ByVal o As Object, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        If o Is Nothing Then
            Debugger.Break()
            Return Nothing
        End If
        TN = TreeViewItems.Nodes.Add(TreeNodeText, TreeNodeText, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        htblNodeObj.Add(TN, o)
        If Not htblObjNode.ContainsKey(o) Then htblObjNode.Add(o, TN)
        Return TN
    End Function
    Public Function AddSubNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal Text As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        TN = ParentNode.Nodes.Add(Text, Text, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        Return TN
    End Function

    Public Function AddSubNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal o As Object, ByVal ObjectName As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode

        ' A missing object adds no node and returns Nothing, so callers storing the result may
        ' keep Nothing.
        If o Is Nothing Then
            Debugger.Break()
            Return Nothing
        End If

        TN = ParentNode.Nodes.Add(ObjectName, ObjectName, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        htblNodeObj.Add(TN, o)
        ' If an object is added twice, the reverse map keeps its first node.
        If Not htblObjNode.ContainsKey(o) Then htblObjNode.Add(o, TN)
        Return TN
    End Function

    Public Function AddSubNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal TreeNodeText As String, ByVal o As Object, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        If o Is Nothing Then
            Debugger.Break()
            Return Nothing
        End If
        TN = ParentNode.Nodes.Add(TreeNodeText, TreeNodeText, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        htblNodeObj.Add(TN, o)
        If Not htblObjNode.ContainsKey(o) Then htblObjNode.Add(o, TN)
        Return TN
    End Function
    Private Sub MoveNode(ByVal NewParentNode As System.Windows.Forms.TreeNode, ByVal TN As System.Windows.Forms.TreeNode)
        ' A TreeNode can belong to one collection only, so it is detached before being added to
        ' its new parent.
        TN.Remove()
        NewParentNode.Nodes.Add(TN)

    End Sub
    ''' <summary>
    ''' Nodes are found by key, which the Add helpers set equal to the node text; only the first
    ''' match under ParentNode is removed and returned, and Nothing means no match.
    ''' </summary>
    Private Function RemoveControledNode(ByVal ObjectName As String, ByVal ParentNode As System.Windows.Forms.TreeNode) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        Dim TNC() As System.Windows.Forms.TreeNode
        TNC = TreeViewItems.Nodes.Find(ObjectName, True)
        If TNC Is Nothing OrElse TNC.Length = 0 Then
            Return Nothing
        End If
        For Each TN In TNC
            If TN.Parent Is ParentNode Then
                RemoveControledNode = TN
                TreeViewItems.Nodes.Remove(TN)
                Exit Function
            End If
        Next
        Return Nothing
    End Function
#End Region
#Region "List View Object Pool manipulation"
    Public Function AddListViewItem(ByVal text As String, ByVal o As Object, ByVal ImgIndex As Integer) As System.Windows.Forms.ListViewItem
        ' Unlike the tree helpers, a missing object throws here instead of returning Nothing.
        If o Is Nothing Then Throw New NullReferenceException()
        Dim LI As System.Windows.Forms.ListViewItem
        LI = ListViewSubItems.Items.Add(text, ImgIndex)
        htblListItmObj.Add(LI, o)
        Return LI
    End Function
#End Region

#End Region

    Private Sub OnMessageReicived(ByVal sender As Object, ByVal s As garviTor.MessageEventArgs)
        ' Errors and warnings color the status label; any other type restores the plain look.
        If s.MessageType = garviTor.MessageEventArgs.EMessageType.Error Then
            ToolStripStatusLabel1.ForeColor = Color.White
            ToolStripStatusLabel1.BackColor = Color.Brown
        ElseIf s.MessageType = garviTor.MessageEventArgs.EMessageType.Warning Then
            ToolStripStatusLabel1.ForeColor = Color.Black
            ToolStripStatusLabel1.BackColor = Color.Yellow
        Else
            ToolStripStatusLabel1.ForeColor = Color.Black
            ToolStripStatusLabel1.BackColor = Color.Transparent
        End If
        ToolStripStatusLabel1.Text = s.Message
        Log(s.Message)

    End Sub
    Public Overloads Sub Log(ByVal Message As String)
        ' Every entry starts with a new line, so the log opens with a blank line, and the whole
        ' text is rebuilt on each call.
        TextBoxLog.Text = TextBoxLog.Text & vbNewLine & Message
    End Sub
    Protected Overridable Overloads Sub Log(ByVal Sender As String, ByVal Message As String, ByVal Level As daltaTec.LogUtility.PriorityLevel)
        Log(Message)
        LogUtil.Log(Sender, Message, Level)
    End Sub

    Protected Overridable Overloads Sub Log(ByVal Message As String, ByVal ex As Exception)
        Log(Message)
        LogUtil.Log(Me, Message, ex)
    End Sub

    Protected Overridable Overloads Sub Log(ByVal Messages() As String, ByVal Level As daltaTec.LogUtility.PriorityLevel)
        ' All messages become one log entry, each followed by a new line.
        Dim strM As String = ""
        For Each str As String In Messages
            strM &= str & vbNewLine
        Next
        Log(strM)
        LogUtil.Log(Me, strM, Level)
    End Sub

    Protected Overridable Overloads Sub Log(ByVal Message As String, ByVal Level As daltaTec.LogUtility.PriorityLevel)
        Log(Message)
        LogUtil.Log(Me, Message, Level)
    End Sub

    Private Function AddFn2Graph(ByVal fn As FunctionBase) As GraphOfVisorSimple

        ' One module graph per function; a repeated call returns the cached graph and creates no
        ' new calculation.
        If htblfnGoV.ContainsKey(fn) Then
            Return htblfnGoV(fn)
        End If
        SystemCalc = New AutoSystemCalc(fn)
        ' Index 1 is "Bode Analisys", which needs SelectedIndex set in Load before any function is
        ' added; any other index gives an imaginary variable.
        If ToolStripComboBoxMainOptions.SelectedIndex = 1 Then
            'Bode Analisys Form
            SystemCalc.VariableIsReal = VariableMain.RealConstant
        Else
            'Linear Analisys Form
            SystemCalc.VariableIsReal = VariableMain.ImaginaryConstant
        End If
        SystemCalc.Scanner = MainScanner
        htblfnSysC.Add(fn, SystemCalc)
        intVisorM.Add(SystemCalc)
        Dim GoV As GraphOfVisorSimple = intVisorM.CurrentGoV
        GoV.Name = "Module Graph " & intVisorM.GraphCount
        htblfnGoV.Add(fn, GoV)
        ' With dontRun set, the graph is registered but no points are computed yet.
        If Not dontRun Then
            SystemCalc.Storage()
        End If
        Return GoV
    End Function
    Private Function AddFn2PhaseGraph(ByVal fn As FunctionBase) As GraphOfVisorSimple
        If htblfnGoVP.ContainsKey(fn) Then
            Return htblfnGoVP(fn)
        End If
        ' An existing calculation is reused, so module and phase graphs of one function share a
        ' single AutoSystemCalc.
        If htblfnSysC.ContainsKey(fn) Then
            SystemCalc = htblfnSysC(fn)
        Else
            SystemCalc = New AutoSystemCalc(fn)
            SystemCalc.Scanner = MainScanner
            htblfnSysC.Add(fn, SystemCalc)
        End If
        intVisorP.Add(SystemCalc)
        Dim GoVP As GraphOfVisorComplexS = intVisorP.CurrentGoV
        GoVP.Show = EGraphShowOne.Phase
        GoVP.Name = "Phase Graph " & intVisorM.GraphCount
        htblfnGoVP.Add(fn, GoVP)
        ' Storage runs here whatever dontRun is set to.
        SystemCalc.Storage()
        Return GoVP
    End Function

    ''' <summary>
    ''' No cache here: each call adds another graph to the complex plane visor.
    ''' </summary>
    Private Function AddFn2ComplexPlain(ByVal fn As LaplaceFunction) As GraphOfVisorComplexPlain
        intVisor2CP.Add(fn)
        Return intVisor2CP.CurrentGoV

    End Function
    Private Function AddFn2AllGraph(ByVal fn As FunctionBase) As GraphOfVisorComplex
        Dim GoV As GraphOfVisorComplex = AddFn2Graph(fn)
        ' This relies on the SystemCalc field as the call above left it, so the phase graph plots
        ' the same calculation as the module graph.
        intVisorP.Add(SystemCalc)
        ' GoV is switched to the phase visor's graph, so the caller gets the phase graph and the
        ' module graph is reachable only through htblfnGoV.
        GoV = intVisorP.CurrentGoV

        GoV.Show = EGraphShowMany.Both
        GoV.Name = "Phase Graph " & intVisorP.GraphCount
        Return GoV
    End Function
    Private Function AddParameterForControl(ByVal p As Parameter) As ScanResponseModifier
        Return ParamToolBar.Add(p)
    End Function

End Class
