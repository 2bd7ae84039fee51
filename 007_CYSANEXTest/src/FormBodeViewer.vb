' Hosts an interactive analyser for parseable and Laplace functions, plotted as module, phase,
' complex-plane and 3D views. Functions, parameters and singularities are registered with
' FunctionManager and mirrored in a tree view, and paired dictionaries map each node to its object
' and back. Plotting wraps a function in an AutoSystemCalc that sweeps the shared MainScanner, and
' htblfnGoV, htblfnGoVP and htblfnSysC tie each function to its graphs and its calculation.
' Selections from the tree, the list or a visor all funnel into SelectItm, which feeds the
' property grid and the toolbars. Load must run before any other member, because it creates the
' dictionaries, the visors and the toolbars that everything else uses.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.Samples.DirectX.UtilityToolkit
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.Math
Imports CYSANEX.Math.Analisys
Imports CYSANEX.Math.Analisys.Transforms
Imports System.Threading.Thread
Imports GraphicsObjects
Imports GraphicsUtilities
Imports CYSANEX.controls
Imports MathUtilities
Imports CYSANEX.Modules
Imports garviTor.StringUtils
Imports daltaTec
Imports MidRange
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Math
Imports System.Windows.Forms
Imports garviTor.MathCore
Imports BVGO.GraphicObjectsAbstract
Imports BVGO.GraphicObjects
Imports MidRange.ggUtil
Imports Visor3D
Imports CYSANEX.TopLevel.Forms
Imports GraphicsObjects.Visuals
Imports garviTor
Imports CYSANEX.Graphics
Imports CYSANEX.apps
Imports CYSANEX.t1d
Imports CYSANEX.Utilities
Imports CYSANEX.TopLevel.Graphics
Imports CYSANEX.Math.Base
Imports CYSANEX.Math.Solvers
Imports CYSANEX.Math.ComplexPolinomial.Forms
Imports CYSANEX.TopLevel.Parsing.Tokens
Imports CYSANEX.TopLevel.Parsing.Conditions
Imports CYSANEX.TopLevel.Laplace.ControlSystems
Imports CYSANEX.Test.ToolBarControls
Imports CYSANEX.Math.GenericFunctions
Imports System.Xml.Serialization
Imports System.IO
Imports CYSANEX.GraphOfVisor

Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Only the parameterless constructor creates this log. The Log overloads that take a level, a
    ''' sender or an exception write through it, while the single-string overload writes only to the
    ''' text box.
    ''' </summary>
    Protected Shared LogUtil As LogUtility
    ''' <summary>
    ''' Load reads intDemoLoaded to pick the starting mode. A field never assigned holds 0, which is
    ''' both None and Linear, so such a form starts in linear mode.
    ''' </summary>
    Enum DemoLoaded
        Amplifier1 = 1
        Amplifier2 = 2
        Amplifier3 = 3
        LM741 = 4
        Integrador = 5
        Derivador = 6
        None = 0
        ''' <summary>
        ''' Linear shares the value 0 with None, so a test against Linear also matches None.
        ''' </summary>
        Linear = None
    End Enum

    ''' <summary>
    ''' Tree image indexes; the list view uses the same image less 2.
    ''' </summary>
    Enum ImageIndexes
        ParseableFunction = 1
        LaplaceFunction = 2
        Parameter = 3
        ''' <summary>
        ''' With the minus-2 rule, a pole (8) shows list icon 6 and a conjugated zero (11) shows 9.
        ''' These are the same numbers SelectLaplaceFunction hard-codes.
        ''' </summary>
        SingularityPole = 8
        SingularityCero = 9
        ConjugatedSingularityPole = 10
        ConjugatedSingularityCero = 11
        RootLocusConfiguration = 13
    End Enum

    '--- enmascarando opciones ---'
    Private intDemoLoaded As DemoLoaded

    ''' <summary>
    ''' When this is true outside linear mode, Load skips creating FRToolBar, so the Rootfinding
    ''' tree node is never made either. InitilizeSubMenus also greys out the root-finder menu item.
    ''' </summary>
    Private disableRootFinding As Boolean
    Private disableRootLocus As Boolean


    ''' <summary>
    ''' The single As clause gives all five names the type VisorCtl.
    ''' Two sets of render controls. SplitGraph points intVisorM and intVisorP at VisorCtlMod1
    ''' and VisorCtlPH1 in tab mode, and at VisorCtlMod2 and VisorCtlPH2 in split mode.
    ''' </summary>
    Private VisorCtlMod1, VisorCtlPH1, VisorCtlMod2, VisorCtlPH2, _
    VisorCtlCP As CYSANEX.controls.VisorCtl


    ''' <summary>
    ''' Set only by the framework constructor, from FullD3DControl1.d3dObj. With the parameterless
    ''' constructor it stays Nothing, which the 3D methods test before using it.
    ''' </summary>
    Private intD3DManager As ID3DManagable
    ''' <summary>
    ''' The control is moved between TabPage3DGraph and the full-screen form. Adding it to one
    ''' container takes it out of the other.
    ''' </summary>
    Friend WithEvents FullD3DControl1 As FullD3DControl2

    ''' <summary>
    ''' Kept so that Load can attach it to the 3D control again and FormClosing can dispose it.
    ''' </summary>
    Private frameWork As Microsoft.Samples.DirectX.UtilityToolkit.Framework


    Private ZoomToolBar As ZoomToolStrip
    Private RLToolBar As RLStripToolBar
    ''' <summary>
    ''' Stays Nothing when root finding is disabled outside linear mode, so code that uses it must
    ''' check for that first.
    ''' </summary>
    Private FRToolBar As FindRootToolStripBar
    ''' <summary>
    ''' Declared WithEvents so that its FunctionCreated event can register new functions through
    ''' OnFFTFunctionCreated.
    ''' </summary>
    Private WithEvents FFTToolBar As FFTToolStripBar

    ''' <summary>
    ''' One sweep shared by every function calculation that AddFn2Graph builds. Load sets it to 128
    ''' points, SetXRanges moves its ends, and the mode settings pick a linear or logarithmic step.
    ''' </summary>
    Private MainScanner As AdvancedSingleScanner


    ''' <summary>
    ''' Folder nodes created by InitilalizeTreeView. tnRecycleBin receives the nodes of removed
    ''' objects, while the objects themselves stay in the dictionaries.
    ''' </summary>
    Private tnVisors As TreeNode
    Private tnLaplaceFn As TreeNode
    Private tnFunctions As TreeNode
    Private tnCursors As TreeNode
    Private tnScan As TreeNode
    Private tnParams As TreeNode
    Private tnParamsControlled As TreeNode
    Private tnFFTObj As TreeNode
    Private tnRecycleBin As TreeNode

    Private tnSings As TreeNode
    Private tnRL As TreeNode

    Private tnParseableFn As TreeNode
    Private tn3D As TreeNode
    Private tnRootFinding As TreeNode
    Private tnOthers As TreeNode

    Private tnFFTSpectrum As TreeNode


    ''' <summary>
    ''' Rebuilt as the list view is refilled, through AddListViewItem. The list selection handler
    ''' reads it to find the object behind the clicked item.
    ''' </summary>
    Private htblListItmObj As Dictionary(Of ListViewItem, Object)
    ''' <summary>
    ''' Holds one entry per node that stands for an object. TreeViewItems_AfterSelect uses the
    ''' absence of a node here to recognise plain folder nodes.
    ''' </summary>
    Private htblNodeObj As Dictionary(Of TreeNode, Object)
    ''' <summary>
    ''' Maps an object to the first node added for it. Later nodes for the same object, such as
    ''' root-locus children, do not replace this entry, so renames, moves and sub-nodes act on the
    ''' first node.
    ''' </summary>
    Private htblObjNode As Dictionary(Of Object, TreeNode)

    ''' <summary>
    ''' Maps a function to its module-visor graph. This is also the set of functions that saveXml
    ''' writes and that OnFunctionChange recomputes.
    ''' </summary>
    Private htblfnGoV As Dictionary(Of FunctionBase, GraphOfVisorSimple)
    ''' <summary>
    ''' Maps a function to its phase-visor graph, when AddFn2PhaseGraph has made one.
    ''' </summary>
    Private htblfnGoVP As Dictionary(Of FunctionBase, GraphOfVisorSimple)

    ''' <summary>
    ''' Maps a function to the one calculation shared by its module and phase graphs. RefreshAll
    ''' recomputes every value stored here.
    ''' </summary>
    Private htblfnSysC As Dictionary(Of FunctionBase, BasicSystemCalc)

    ''' <summary>
    ''' The function drawn in 3D. While it is set, its DataChange event is wired to
    ''' ToolStripButtonShow3D_Click so that edits redraw the surface.
    ''' </summary>
    Private Selected3Dfn As FunctionBase

    ''' <summary>
    ''' The singularity last chosen through SelectItm. RemoveSing and the menu command that adds the
    ''' selected singularity to a function act on it.
    ''' </summary>
    Private SelectedSing As CYSANEX.Math.Singularity

    ''' <summary>
    ''' The current Laplace function, which the singularity menu commands target. Selection, change
    ''' events and CreateLaplaceAmplifier all set it.
    ''' </summary>
    Private LapFn As LaplaceFunction
    ''' <summary>
    ''' The current function. CreateFunction, SelectItm and the change events set it, and it may
    ''' hold a LaplaceFunction as well as a parseable one.
    ''' </summary>
    Private Fn As FunctionBase

    Private Pr As Parameter

    ''' <summary>
    ''' The object that the add-to-graph, remove-graph and 3D commands act on.
    ''' </summary>
    Private selectedObj As Object

    ''' <summary>
    ''' Working slot holding the calculation last created or looked up. AddFn2AllGraph depends on
    ''' AddFn2Graph leaving the function's calculation here.
    ''' </summary>
    Dim SystemCalc As AutoSystemCalc

    ''' <summary>
    ''' Created on the first Function selection and then reused: later selections only swap its
    ''' SelectedFunction. The expression editor reads and writes its Expresion.
    ''' </summary>
    Private FnProp As FunctionPropertiesDescriptor
    ''' <summary>
    ''' Both scanner descriptors are created the first time their scanner is selected. SCProp also
    ''' wires its Change event to OnScannerChange at that moment.
    ''' </summary>
    Private ScProp2 As ScannerPropertiesDescriptorBase
    Private SCProp As ScannerPropertiesDescriptor


    ''' <summary>
    ''' While this is true, AddFn2Graph skips computing, AddFunction leaves selectedObj alone and
    ''' OnFunctionChange ignores edits. The demos set it around building a system and finish with
    ''' RefreshAll.
    ''' </summary>
    Dim dontRun As Boolean

    ''' <summary>
    ''' The mode index last applied: 0 for linear and 1 for Bode. The mode combo handler returns
    ''' early when the new choice equals it.
    ''' </summary>
    Dim PreviousOption As Integer

    ''' <summary>
    ''' After FillExpresionEditor runs, cbItmMathFn refers to the User Functions group.
    ''' OnParamChanged therefore adds and removes entries in that group.
    ''' </summary>
    Dim cbItmFn, cbItmMathFn As WordItemBase


#Region " fn's para lambda exp's "

    ''' <summary>
    ''' Used to marshal the parameterless Show3DSelectedFunction onto the UI thread with
    ''' BeginInvoke.
    ''' </summary>
    Delegate Sub simpleDelegate()
    Dim DelPtr As simpleDelegate
    ''' <summary>
    ''' While this is true, the 3D limits key handler returns without applying anything. Load sets
    ''' it around writing the limits box.
    ''' </summary>
    Dim Disable3DLimitChange As Boolean

#End Region


#Region " Toolstrip for math functions"
#End Region

#Region "FormBodeViewer"

#Region " Main Form Component Declarations "

#End Region

#Region " Fields "

    ''' <summary>
    ''' Main chooses between the DirectX framework loop and a plain Application.Run based on this
    ''' flag.
    ''' </summary>
    Private Shared UseDirectX As Boolean = True

    ''' <summary>
    ''' Created along with the form. Its FormClosing handler puts the 3D control back into its tab.
    ''' </summary>
    Private WithEvents intFormFullScreen As New SecundaryForms.FrmFullScreen
    Private frmAbout As SecundaryForms.FrmAbout
    ''' <summary>
    ''' The module and phase visors are created in Load around their VisorCtl controls. Their
    ''' Selected events lead to onSelectItm.
    ''' </summary>
    Private WithEvents intVisorM As GraphicsObjects.VisorXYAdvanced
    Private WithEvents intVisorP As GraphicsObjects.VisorXYAdvanced
    ''' <summary>
    ''' The complex-plane visor, which holds root loci and Laplace functions added by
    ''' AddFn2ComplexPlain.
    ''' </summary>
    Private WithEvents intVisor2CP As GraphicsObjects.VisorComplexPlain

    ''' <summary>
    ''' Its ParamAdded and ParamRemoved events keep the Controlled node of the tree in step with the
    ''' parameters under control.
    ''' </summary>
    Private WithEvents ParamToolBar As GraphicsUtilities.ParametricsToolStripBar

    Private WithEvents CursorToolBar As GraphicsUtilities.CursorToolStripBar

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Sets up the form without any 3D framework, so intD3DManager stays Nothing and the 3D
    ''' commands report that the environment is unavailable.
    ''' </summary>
    Sub New()
        MyBase.New()

        Me.InitializeComponent()
        ' The log is created once per process, in BVLog.txt beside the executable, and every new
        ' form resets it.
        If LogUtil Is Nothing Then
            LogUtil = New LogUtility(System.Windows.Forms.Application.StartupPath() & "\BVLog.txt")
        End If

        LogUtil.Reset()

    End Sub


    ''' <summary>
    ''' Builds the 3D control in code, places it in the 3D tab and initialises it with the DirectX
    ''' framework. It then keeps the control's d3dObj as intD3DManager.
    ''' </summary>
    Sub New(ByVal f As Microsoft.Samples.DirectX.UtilityToolkit.Framework)
        MyBase.New()

        frameWork = f

        Me.InitializeComponent()

        Me.FullD3DControl1 = New FullD3DControl2
        ' Code generated by the windows forms designer 
        Me.FullD3DControl1.BackColor = System.Drawing.Color.Coral
        Me.FullD3DControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FullD3DControl1.frameWork = Nothing
        Me.FullD3DControl1.Location = New System.Drawing.Point(3, 3)
        Me.FullD3DControl1.MinimumSize = New System.Drawing.Size(200, 200)
        Me.FullD3DControl1.Name = "FullD3DControl1"
        Me.FullD3DControl1.Size = New System.Drawing.Size(453, 371)
        Me.FullD3DControl1.TabIndex = 0
        Me.TabPage3DGraph.Controls.Add(Me.FullD3DControl1)

        ' The framework is attached only after the control sits in its tab page, and
        ' InitializeApplication runs after that. Load repeats both steps whenever frameWork is
        ' set.
        Me.FullD3DControl1.frameWork = frameWork
        Me.FullD3DControl1.InitializeApplication()
        ' d3dObj is read after InitializeApplication has run, and the 3D methods depend on it.
        Me.intD3DManager = Me.FullD3DControl1.d3dObj
    End Sub

#End Region

#End Region
#Region "Onload"
    ''' <summary>
    ''' The order of steps matters here. The dictionaries come first because every AddSubNode writes
    ''' to them; the visors come before SplitGraph, which assigns their render controls; and the
    ''' toolbars come before InitilalizeTreeView, which attaches toolbar objects to tree nodes.
    ''' </summary>
    Private Sub FormBodeViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        htblNodeObj = New Dictionary(Of System.Windows.Forms.TreeNode, Object)()
        htblListItmObj = New Dictionary(Of ListViewItem, Object)()
        htblObjNode = New Dictionary(Of Object, System.Windows.Forms.TreeNode)()
        htblfnGoV = New Dictionary(Of FunctionBase, GraphOfVisorSimple)()
        htblfnGoVP = New Dictionary(Of FunctionBase, GraphOfVisorSimple)()
        htblfnSysC = New Dictionary(Of FunctionBase, BasicSystemCalc)()
        MainScanner = New AdvancedSingleScanner
        ' Every calculation built by AddFn2Graph uses this scanner, so every plotted function gets
        ' 128 points per sweep.
        MainScanner.NumberOfPoints = 128
        VisorCtlMod1 = New VisorCtl()
        VisorCtlPH1 = New VisorCtl()
        VisorCtlMod2 = New VisorCtl()
        VisorCtlPH2 = New VisorCtl()
        VisorCtlCP = New VisorCtl()
        ' There are two render controls each for module and phase, one pair for tab mode and one
        ' for split mode, so that SplitGraph can swap between them without building new ones.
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
        ' The visors start on the tab-mode controls. SplitGraph, called just below, re-points them
        ' according to the split button's state.
        intVisorM = New VisorXYAdvanced(VisorCtlMod1)
        intVisorP = New VisorXYAdvanced(VisorCtlPH1)
        intVisor2CP = New VisorComplexPlain(VisorCtlCP)
        intVisor2CP.RenderControl = VisorCtlCP
        SplitGraph()

        ' Item 0 is linear and item 1 is Bode. AddFn2Graph, AddFn2PhaseGraph and PreviousOption
        ' all depend on this order.
        ToolStripComboBoxMainOptions.Items.Add("Linear Analisys")
        ToolStripComboBoxMainOptions.Items.Add("Bode Analisys")
        ' The expression editor button stays disabled until SelectItm sees a Function.
        ToolStripButtonShowExpresionEditor.Enabled = False
        FillExpresionEditor()
        ' The mode settings call RefreshAll, which has nothing to compute yet. The combo index is
        ' set afterwards, and because the combo reacts only to DropDownClosed, setting it here
        ' shows no prompt.
        If intDemoLoaded = DemoLoaded.Linear Then
            LinearSettings()
            ToolStripComboBoxMainOptions.SelectedIndex = 0
        Else
            BodeSettings()
            ToolStripComboBoxMainOptions.SelectedIndex = 1
        End If
        ComplexPlainSettings()
        ' Each toolbar is placed at y = 25 inside ToolStripContainer1 and starts hidden. The menu
        ' and buttons show them later.
        ZoomToolBar = New ZoomToolStrip(intVisorM, ToolStripContainer1)
        ZoomToolBar.Visible = False
        ZoomToolBar.Container.Location = New Point(0, 25)

        RLToolBar = New RLStripToolBar(intVisor2CP, ToolStripContainer1)
        RLToolBar.Container.Location = New Point(0, 25)
        RLToolBar.Visible = False

        ParamToolBar = New ParametricsToolStripBar(ToolStripContainer1)
        ParamToolBar.Location = New Point(0, 25)
        ParamToolBar.ToolBarIsVisible = False

        CursorToolBar = New CursorToolStripBar(intVisorM, ToolStripContainer1)
        CursorToolBar.Container.Location = New Point(0, 25)
        CursorToolBar.Visible = False

        FFTToolBar = New FFTToolStripBar(intVisorP, ToolStripContainer1)
        FFTToolBar.Container.Location = New Point(0, 25)
        FFTToolBar.Visible = False
        ' The FFT toolbar draws into the phase visor and takes its time-domain data from the
        ' module visor.
        FFTToolBar.TimeVisor = intVisorM
        'Applies disables
        If intDemoLoaded <> DemoLoaded.Linear AndAlso disableRootFinding Then

        Else
            FRToolBar = New FindRootToolStripBar(intVisorM, ToolStripContainer1)
            FRToolBar.Container.Location = New Point(0, 25)

        End If

        ' The tree is built after the toolbars because its nodes carry CursorToolBar,
        ' FRToolBar.RootFinderObject, ParamToolBar.Scanner and FFTToolBar.FFTSpectrum.
        InitilalizeTreeView()
        DisableRemoveButtons()
        InitilizeSubMenus()
        FullD3DControl1.BackColor = Color.FromArgb(45, 50, 170)
        ' A click on a graph in any visor reaches SelectItm through onSelectItm, which clears the
        ' tree and list selection first.
        AddHandler intVisorM.Selected, AddressOf onSelectItm
        AddHandler intVisorP.Selected, AddressOf onSelectItm
        AddHandler intVisor2CP.Selected, AddressOf onSelectItm
        ' Both a visor change and a change of limits in the 3D view recompute the 3D grid through
        ' Refresh3DGraph.
        AddHandler FullD3DControl1.d3dObj.VisorChange, AddressOf On3DVisor_change
        AddHandler FullD3DControl1.d3dObj.VisorLimitsChange, AddressOf On3DVisor_change
        AddHandler garviTor.MessageManager.SendMessage, AddressOf OnMessageReicived
        ' Changes to the parser's function and parameter collections keep the editor's User
        ' Functions group current.
        AddHandler Parser.FunctionsChanged, AddressOf OnParamChanged
        AddHandler Parser.ParamsChanged, AddressOf OnParamChanged
        If frameWork IsNot Nothing Then

            Disable3DLimitChange = True
            FullD3DControl1.frameWork = frameWork
            FullD3DControl1.InitializeApplication()
            ' The limits box shows the X range of the 3D analysis area. The ±value and up/down
            ' handlers read that text back.
            ToolStripComboBox3DLimits.Text = intD3DManager.AnalisysArea.XRange.ToString()
            Disable3DLimitChange = False
        End If
        ' Mono lays the top strips out before their items are measured, and sizes the panel for
        ' fewer rows than it places: lay each strip out again and keep the panel's rows.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ToolStripContainer1.TopToolStripPanel.AutoSize = False
            For Each ts As ToolStrip In ToolStripContainer1.TopToolStripPanel.Controls
                ts.PerformLayout()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the expression editor's word lists in two groups. The first holds the parser's
    ''' built-in functions with operators left out, and the second holds the known user functions;
    ''' each icon is read from a resource stored beside the form's type.
    ''' </summary>
    Private Sub FillExpresionEditor()
        cbItmMathFn = New WordItemBase("Built IN Functions", "Built IN Functions")
        cbItmMathFn.Icon = New System.Drawing.Icon(Me.GetType(), "F.ico")

        For Each bnInFn As BuitlInFunctionContainer In CYSANEX.TopLevel.Parsing.Parser.BuiltInFunctions
            ' Operator entries are left out of the word list. The four arithmetic characters are
            ' registered separately as keys at the end of this method.
            If bnInFn.OperatorType <> BuitlInFunctionContainer.EOperatorType.Operator Then
                cbItmMathFn.Add(bnInFn.FunctionExpresionOperator, bnInFn)
            End If
        Next
        FormPropertyEditorUI.Editor.AddItem(cbItmMathFn)

        cbItmMathFn = New WordItemBase("User Functions", "User Functions")
        cbItmMathFn.Icon = New System.Drawing.Icon(Me.GetType(), "fx.ico")
        ' cbItmMathFn is reassigned here and keeps pointing at this group, which OnParamChanged
        ' edits later.
        cbItmMathFn.Add(CYSANEX.TopLevel.Parsing.Parser.KnownFuntions)
        FormPropertyEditorUI.Editor.AddItem(cbItmMathFn)

        Dim chrThams() As Char = {"+"c, "/"c, "-"c, "*"c}
        FormPropertyEditorUI.Editor.AddKeys(chrThams)

    End Sub
    ''' <summary>
    ''' The framework is disposed when the form closes. In the DirectX path, Main's Using block
    ''' disposes it again as it exits.
    ''' </summary>
    Private Sub FormBodeViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If frameWork IsNot Nothing Then frameWork.Dispose()
    End Sub
    Private Sub InitilizeSubMenus()
        ' The root-finder menu item is the only one this method sets.
        ToolStripMenuItemRootFinderToolBar.Enabled = Not disableRootFinding

    End Sub

    ''' <summary>
    ''' Switches to linear analysis. It enables the linear demos, gives the scanner linear steps,
    ''' sets X from -10 to 10 and Y from -12 to 12 on both visors, then recomputes the plotted
    ''' functions.
    ''' </summary>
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

            ' SetXRanges takes the maximum first, so this makes the visor X range -10..10 and
            ' sweeps the scanner from -10 to 10.
            SetXRanges(10, -10)
            SetYRanges(12, -12)

            intVisorM.AutoResize = True
            intVisorM.AutoScale = True
            intVisorM.Name = "Module Visor"
            intVisorM.YAxisProperties.AxisType = EAxisType.Linear
            intVisorM.YAxisProperties.AxisLabel = "Y"
            intVisorM.YAxisProperties.AxisUnit = "-"
            intVisorM.YAxisProperties.UnitIsVisible = False

            ' In linear mode the phase visor keeps a logarithmic X axis. Only its labels change
            ' here.
            intVisorP.YAxisProperties.AxisType = EAxisType.Degree
            intVisorP.XAxisProperties.AxisType = EAxisType.Logarithmic
            intVisorP.XAxisProperties.AxisLabel = "x"
            intVisorP.XAxisProperties.AxisUnit = "-"
            intVisorP.XAxisProperties.UnitIsVisible = False
            intVisorP.AutoResize = True
            intVisorP.Name = "Phase Visor"

            ' RefreshAll recomputes only when auto-refresh is checked, so with it off the new
            ' ranges take effect at the next computation.
            RefreshAll()
        Catch ex As Exception
            ' A failure is written to the log text box only. The settings applied before the
            ' failing line stay as they are.
            Log(ex.Message)
            Debugger.Break()
        End Try
    End Sub
    ''' <summary>
    ''' Switches to Bode analysis. It sweeps from 0.1 Hz to 1 MHz in logarithmic steps, labels the
    ''' module axis in dB and the phase axis in degrees, and enables the Bode demos.
    ''' </summary>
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

            ' The lower end is 0.1 rather than 0, because a logarithmic scale has no place for
            ' zero.
            SetXRanges(1000000, 0.1)
            MainScanner.TypeOfStep = AdvancedSingleScanner.TypeOfIncrement.Logarthmic

            intVisorM.YRange = New RangeF(0.01, 1000)
            intVisorM.YAxisProperties.AxisType = EAxisType.Decibell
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
            intVisorP.YAxisProperties.AxisType = EAxisType.Degree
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

    ''' <summary>
    ''' Recomputes every calculation in htblfnSysC, but only while auto-refresh is checked. The
    ''' first calculation enumerated is reset before storing; the rest only store, each with
    ''' UseSharedScanner switched on.
    ''' </summary>
    Public Sub RefreshAll()
        'Refresh current Calculated Functions
        If ToolStripButtonAutoRefresh2D.Checked Then
            Dim intActFnIndx As Integer
            For Each sysC As AutoSystemCalc In htblfnSysC.Values

                sysC.UseSharedScanner = True
                ' The counter starts at 0, so only the first pass through the loop calls Reset.
                If intActFnIndx = 0 Then sysC.Reset()

                sysC.Storage()

                intActFnIndx += 1
            Next
        End If

    End Sub
    ''' <summary>
    ''' Sets both complex-plane axes to -10000..10000 as a symmetrical view in which root loci and
    ''' singularities are drawn.
    ''' </summary>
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
    ''' <summary>
    ''' The arguments come maximum first, but RangeF is built minimum first. SetYRanges(12, -12),
    ''' for example, gives the range -12..12 on both visors.
    ''' </summary>
    Public Sub SetYRanges(ByVal yMax As Single, ByVal yMin As Single)
        intVisorM.YRange = New RangeF(yMin, yMax)
        intVisorP.YRange = New RangeF(yMin, yMax)
    End Sub
    ''' <summary>
    ''' Moves both visors' X range and the main scanner's ends together. SetXRanges(10000000, 1),
    ''' for example, sweeps from 1 to 1e7 and shows the same span.
    ''' </summary>
    Public Sub SetXRanges(ByVal xMax As Single, ByVal xMin As Single)
        intVisorM.XRange = New RangeF(xMin, xMax)
        intVisorP.XRange = New RangeF(xMin, xMax)
        MainScanner.FinalValue = xMax
        MainScanner.InitialValue = xMin
    End Sub
#Region "Treeview"
#Region "Main Tree Object Pool Handle"

    ''' <summary>
    ''' Builds three roots: Functions, Parameters and Others. Nodes made through the overloads that
    ''' take an object go into the dictionaries, while the rest remain plain folders. The
    ''' Rootfinding and 3D Enviroment nodes appear only when their objects exist.
    ''' </summary>
    Public Sub InitilalizeTreeView()
        tnFunctions = AddRootNode("Functions", 1)
        tnParams = AddRootNode("Parameters", ImageIndexes.Parameter)
        tnOthers = AddRootNode("Others", 15)

        tnVisors = AddSubNode(tnOthers, "Visors", 0)
        tnRL = AddSubNode(tnOthers, "Root Locus", ImageIndexes.RootLocusConfiguration)
        tnScan = AddSubNode(tnOthers, "Scan", 4)
        ' This node is bound to CursorToolBar itself, so selecting it reaches the "sender Is
        ' CursorToolBar" case in SelectItm.
        tnCursors = AddSubNode(tnOthers, "Cursors", CursorToolBar, 5)
        If FRToolBar IsNot Nothing Then tnRootFinding = AddSubNode(tnOthers, "Rootfinding", FRToolBar.RootFinderObject, 14)
        tnFFTObj = AddSubNode(tnOthers, "FFT", 6)
        tn3D = AddSubNode(tnOthers, "3D Graph", FullD3DControl1, 17)
        tnRecycleBin = AddSubNode(tnOthers, "Recycle Bin", 7)
        tnParseableFn = AddSubNode(tnFunctions, "Parseable Functions", ImageIndexes.ParseableFunction)
        tnLaplaceFn = AddSubNode(tnFunctions, "Bode Functions", ImageIndexes.LaplaceFunction)
        tnSings = AddSubNode(tnParams, "Singularities", 12)
        AddSubNode(tnVisors, intVisorM, intVisorM.Name, 0)
        AddSubNode(tnVisors, intVisorP, intVisorP.Name, 0)
        AddSubNode(tnVisors, intVisor2CP, intVisor2CP.Name, 0)

        ' MainScanner is a LinearSingleScanner (OnScannerChange casts it to one), so its node
        ' reaches that case of SelectItm.
        AddSubNode(tnScan, ParamToolBar.Scanner, "Parametrics Scanner", 4)
        AddSubNode(tnScan, MainScanner, "Main Scanner", 4)
        tnFFTSpectrum = AddSubNode(tnFFTObj, FFTToolBar.FFTSpectrum, "FFT Spectrum", 6)
        If intD3DManager IsNot Nothing Then AddSubNode(tn3D, intD3DManager, "3D Enviroment", 4)
        tnParamsControlled = AddSubNode(tnParams, "Controlled", ImageIndexes.Parameter)

        tnFunctions.Expand()
    End Sub
    ''' <summary>
    ''' The text doubles as the node's key, which lets RemoveControledNode find nodes by their
    ''' displayed name. The selected image matches the normal image.
    ''' </summary>
    Public Function AddRootNode(ByVal TreeNodeText As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        TN = TreeViewItems.Nodes.Add(TreeNodeText, TreeNodeText, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        Return TN
    End Function
    ''' <summary>
    ''' A null object breaks into the debugger and returns Nothing without adding a node. Otherwise
    ''' the node is recorded in both dictionaries, and an object already present keeps its first
    ''' node.
    ''' </summary>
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
    ''' <summary>
    ''' Creates a folder node that is kept out of both dictionaries, so AfterSelect treats it as a
    ''' folder.
    ''' </summary>
    Public Function AddSubNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal Text As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode
        TN = ParentNode.Nodes.Add(Text, Text, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        Return TN
    End Function

    ''' <summary>
    ''' The object comes before the name here, while the overload below takes the text before the
    ''' object. The types of the arguments decide which overload a call reaches.
    ''' </summary>
    Public Function AddSubNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal o As Object, ByVal ObjectName As String, ByVal ImgIndex As Integer) As System.Windows.Forms.TreeNode
        Dim TN As System.Windows.Forms.TreeNode

        If o Is Nothing Then
            Debugger.Break()
            Return Nothing
        End If

        TN = ParentNode.Nodes.Add(ObjectName, ObjectName, ImgIndex)
        TN.SelectedImageIndex = ImgIndex
        htblNodeObj.Add(TN, o)
        If Not htblObjNode.ContainsKey(o) Then htblObjNode.Add(o, TN)
        Return TN
    End Function

    ''' <summary>
    ''' The text comes before the object in this overload. OnParamAdded and the Cursors node use
    ''' this one.
    ''' </summary>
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
    ''' <summary>
    ''' The same TreeNode is detached and re-added, so both dictionaries keep pointing at it after
    ''' the move.
    ''' </summary>
    Private Sub MoveNode(ByVal NewParentNode As System.Windows.Forms.TreeNode, ByVal TN As System.Windows.Forms.TreeNode)
        TN.Remove()
        NewParentNode.Nodes.Add(TN)

    End Sub
    ''' <summary>
    ''' Searches the whole tree for nodes whose key equals the name and removes the first whose
    ''' parent is ParentNode, returning it. For example, with "p1" under both Parameters and
    ''' Controlled, only the Controlled node goes. The node's dictionary entries remain.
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
                ' Assigning to the function name sets the return value before Exit Function.
                RemoveControledNode = TN
                TN.Remove()
                Exit Function
            End If
        Next
        Return Nothing
    End Function
#End Region
#Region "List View Object Pool manipulation"
    ''' <summary>
    ''' Unlike the tree helpers, which return Nothing, this one throws on a null object. The item is
    ''' mapped to its object so that the selection handler can find it.
    ''' </summary>
    Public Function AddListViewItem(ByVal text As String, ByVal o As Object, ByVal ImgIndex As Integer) As System.Windows.Forms.ListViewItem
        If o Is Nothing Then Throw New NullReferenceException()
        Dim LI As System.Windows.Forms.ListViewItem
        LI = ListViewSubItems.Items.Add(text, ImgIndex)
        htblListItmObj.Add(LI, o)
        Return LI
    End Function
#End Region

#End Region

    ''' <summary>
    ''' Colours the status label by message type: Error gets white on brown, Warning black on
    ''' yellow, and any other type, Alert_Error included, black on transparent. The message is then
    ''' written to the log box.
    ''' </summary>
    Private Sub OnMessageReicived(ByVal sender As Object, ByVal s As garviTor.MessageEventArgs)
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
    ''' <summary>
    ''' Puts a line break before each message, so every entry begins on a new line after the
    ''' existing text.
    ''' </summary>
    Public Overloads Sub Log(ByVal Message As String)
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

    ''' <summary>
    ''' Joins the messages with a line break after each; {"a", "b"} becomes "a", break, "b", break.
    ''' The joined text is written once to each log.
    ''' </summary>
    Protected Overridable Overloads Sub Log(ByVal Messages() As String, ByVal Level As daltaTec.LogUtility.PriorityLevel)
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

    ''' <summary>
    ''' Plotting the same function twice returns its first graph. Otherwise it builds a calculation
    ''' over MainScanner, with a real variable in Bode mode and an imaginary one otherwise, and
    ''' registers it. It adds the calculation to the module visor and keeps the new graph.
    ''' </summary>
    Private Function AddFn2Graph(ByVal fn As FunctionBase) As GraphOfVisorSimple

        If htblfnGoV.ContainsKey(fn) Then
            Return htblfnGoV(fn)
        End If
        SystemCalc = New AutoSystemCalc(fn)
        If ToolStripComboBoxMainOptions.SelectedIndex = 1 Then
            'Bode Analisys Form
            SystemCalc.VariableIsReal = VariableMain.Real
        Else
            'Linear Analisys Form
            SystemCalc.VariableIsReal = VariableMain.Imaginary
        End If
        SystemCalc.Scanner = MainScanner
        htblfnSysC.Add(fn, SystemCalc)
        intVisorM.Add(SystemCalc)
        ' CurrentGoV is read right after Add, so it is the graph that was just created.
        Dim GoV As GraphOfVisorSimple = intVisorM.CurrentGoV
        ' The number is the graph count after adding, so the third module graph is named "Module
        ' Graph 3".
        GoV.Name = "Module Graph " & intVisorM.GraphCount
        htblfnGoV.Add(fn, GoV)
        ' While a demo runs with dontRun set, the calculation waits for the RefreshAll at the
        ' demo's end.
        If Not dontRun Then
            SystemCalc.Storage()
        End If
        Return GoV
    End Function
    ''' <summary>
    ''' Reuses the function's module calculation when one exists, so both graphs share a single
    ''' sweep. The phase graph is computed at once, whatever dontRun says, and it is numbered from
    ''' the module visor's count.
    ''' </summary>
    Private Function AddFn2PhaseGraph(ByVal fn As FunctionBase) As GraphOfVisorSimple
        If htblfnGoVP.ContainsKey(fn) Then
            Return htblfnGoVP(fn)
        End If
        If htblfnSysC.ContainsKey(fn) Then
            SystemCalc = htblfnSysC(fn)
        Else
            SystemCalc = New AutoSystemCalc(fn)
            ' Bode or Linear variable, as AddFn2Graph sets it.
            SystemCalc.VariableIsReal = If(ToolStripComboBoxMainOptions.SelectedIndex = 1, VariableMain.Real, VariableMain.Imaginary)
            SystemCalc.Scanner = MainScanner
            htblfnSysC.Add(fn, SystemCalc)
        End If
        intVisorP.Add(SystemCalc)
        Dim GoVP As GraphOfVisorComplexS = intVisorP.CurrentGoV
        GoVP.Show = EGraphShowOne.Phase
        GoVP.Name = "Phase Graph " & intVisorM.GraphCount
        htblfnGoVP.Add(fn, GoVP)
        SystemCalc.Storage()
        Return GoVP
    End Function

    ''' <summary>
    ''' Nothing records this graph in a dictionary. RemoveFunction later finds complex-plane graphs
    ''' through their BindedObject instead.
    ''' </summary>
    Private Function AddFn2ComplexPlain(ByVal fn As LaplaceFunction) As GraphOfVisorComplexPlain
        intVisor2CP.Add(fn)
        Return intVisor2CP.CurrentGoV

    End Function
    ''' <summary>
    ''' Depends on AddFn2Graph leaving the function's calculation in SystemCalc. The phase-visor
    ''' graph it adds shows both parts and is not recorded in htblfnGoVP.
    ''' </summary>
    Private Function AddFn2AllGraph(ByVal fn As FunctionBase) As GraphOfVisorComplex
        Dim GoV As GraphOfVisorComplex = AddFn2Graph(fn)
        intVisorP.Add(SystemCalc)
        GoV = intVisorP.CurrentGoV

        GoV.Show = EGraphShowMany.Both
        GoV.Name = "Phase Graph " & intVisorP.GraphCount
        Return GoV
    End Function
    ''' <summary>
    ''' Returns the modifier that scans the parameter. Callers set its Range, Alinearity and Enable
    ''' afterwards.
    ''' </summary>
    Private Function AddParameterForControl(ByVal p As Parameter) As ScanResponseModifier
        Return ParamToolBar.Add(p)
    End Function


    ''' <summary>
    ''' Places a root-locus node under Root Locus with child nodes for its direct, feedback and,
    ''' when present, global feedback functions. Because htblObjNode keeps the first node, these
    ''' children do not take over the functions' own nodes.
    ''' </summary>
    Private Sub AddRootLocus(ByVal RL As RootLocusBase)
        Dim tn As TreeNode = AddSubNode(tnRL, RL, RL.Name, ImageIndexes.RootLocusConfiguration)
        AddSubNode(tn, RL.LaplaceDirectObject, RL.LaplaceDirectObject.Name, ImageIndexes.LaplaceFunction)
        AddSubNode(tn, RL.LaplaceFeedbackObject, RL.LaplaceFeedbackObject.Name, ImageIndexes.LaplaceFunction)
        If Not (RL.LaplaceGlobalFeedBackedObject Is Nothing) Then
            AddSubNode(tn, RL.LaplaceGlobalFeedBackedObject, RL.LaplaceGlobalFeedBackedObject.Name, ImageIndexes.LaplaceFunction)
        End If
    End Sub

#Region "Functions && Singularities, Parameters Add Remove"
    ''' <summary>
    ''' The Laplace function must already have a node, or execution stops. The icon is chosen by
    ''' type and conjugation, and the list icon is the tree index less 2; a conjugated zero, for
    ''' example, uses 11 in the tree and 9 in the list. The new singularity is then shown in the
    ''' property grid.
    ''' </summary>
    Private Sub AddSing(ByVal Sing As Singularity, ByVal LapFn As LaplaceFunction)
        If Not htblObjNode.ContainsKey(LapFn) Then Stop : Exit Sub
        Dim nd As TreeNode = htblObjNode.Item(LapFn)
        If Sing.SingularitieType = SingType.Zero Then
            If Sing.IsConjugated Then
                AddSubNode(nd, Sing, Sing.Name, ImageIndexes.ConjugatedSingularityCero)
                AddListViewItem(Sing.Name, Sing, ImageIndexes.ConjugatedSingularityCero - 2)
            Else
                AddSubNode(nd, Sing, Sing.Name, ImageIndexes.SingularityCero)
                AddListViewItem(Sing.Name, Sing, ImageIndexes.SingularityCero - 2)
            End If
        Else
            If Sing.IsConjugated Then
                AddSubNode(nd, Sing, Sing.Name, ImageIndexes.ConjugatedSingularityPole)
                AddListViewItem(Sing.Name, Sing, ImageIndexes.ConjugatedSingularityPole - 2)
            Else
                AddSubNode(nd, Sing, Sing.Name, ImageIndexes.SingularityPole)
                AddListViewItem(Sing.Name, Sing, ImageIndexes.SingularityPole - 2)
            End If
        End If

        selectedObj = Sing
        PropertyGrid1.SelectedObject = Sing
    End Sub

    ''' <summary>
    ''' Registers a new function with FunctionManager. A Function already registered and in the tree
    ''' is ignored, while any other function gets a fresh node every time. The function's name and
    ''' data changes are then wired to OnNameChange and OnFunctionChange.
    ''' </summary>
    Private Sub AddFunction(ByVal Fn As FunctionBase)
        If FunctionManager.Contains(Fn) Then
            ' Fn here is the parameter, which hides the form field of the same name.
            If TypeOf Fn Is [Function] AndAlso htblObjNode.ContainsKey(Fn) Then
                Exit Sub
            End If
        Else
            FunctionManager.Add(Fn)
        End If

        ' Laplace functions go under Bode Functions and every other function under Parseable
        ' Functions.
        If TypeOf Fn Is LaplaceFunction Then
            AddSubNode(tnLaplaceFn, Fn, Fn.Name, ImageIndexes.LaplaceFunction)
        Else
            AddSubNode(tnParseableFn, Fn, Fn.Name, ImageIndexes.ParseableFunction)
        End If

        'Limpiamos la seleccion
        TreeViewItems.SelectedNode = Nothing
        ListViewSubItems.SelectedItems.Clear()

        AddHandler Fn.NameChange, AddressOf OnNameChange
        AddHandler Fn.DataChange, AddressOf OnFunctionChange

        ' Me.Fn is the form field, not the argument. CreateFunction has just set it to this
        ' function, but other callers may leave it pointing elsewhere.
        If Not dontRun Then selectedObj = Me.Fn
    End Sub

    ''' <summary>
    ''' FunctionManager builds the function from the expression and name. The form field Fn is set
    ''' to it before AddFunction runs, and the description is applied afterwards.
    ''' </summary>
    Private Function CreateFunction(ByVal Expresion As String, ByVal Name As String, ByVal Description As String) As [Function]
        Fn = FunctionManager.Add(Expresion, Name)
        AddFunction(Fn)
        Fn.Description = Description
        Return Fn
    End Function

    Private Function CreateFunction(ByVal Expresion As String) As [Function]
        Fn = FunctionManager.Add(Expresion)
        AddFunction(Fn)
        Return Fn
    End Function

    Private Function CreateFunction() As [Function]
        ' Every parseable demo starts from "sin(x)" and then overwrites Parts(0).Expresion.
        Return CreateFunction("sin(x)")
    End Function

    ''' <summary>
    ''' A null or empty name uses the default constructor. KReal is stored as the function's Real
    ''' value; the demos pass their gain there, such as 100000 for A and 0.01 for B.
    ''' </summary>
    Private Function CreateLaplaceFunction(ByVal BaseName As String, ByVal KReal As Single) As CYSANEX.TopLevel.Parsing.FunctionBase
        Dim Lap As CYSANEX.TopLevel.Laplace.LaplaceFunction
        If BaseName Is Nothing OrElse BaseName = "" Then
            Lap = New LaplaceFunction()
        Else
            Lap = New LaplaceFunction(BaseName)
        End If
        Lap.Real = KReal
        AddFunction(Lap)
        Return Lap
    End Function

    ''' <summary>
    ''' The parameter is registered with FunctionManager and given a node under Parameters. Only its
    ''' name changes are followed, to keep the node text in step.
    ''' </summary>
    Private Function CreateParameter(ByVal Name As String) As Parameter
        Dim Param As New Parameter(Name)
        Param = Param
        FunctionManager.Add(Param)
        AddSubNode(tnParams, Param, Param.Name, ImageIndexes.Parameter)
        AddHandler Param.NameChange, AddressOf OnNameChange
        Return Param
    End Function

    Private Function CreateParameter() As Parameter
        Dim Param As New Parameter()
        Param = Param
        FunctionManager.Add(Param)
        AddSubNode(tnParams, Param, Param.Name, ImageIndexes.Parameter)
        AddHandler Param.NameChange, AddressOf OnNameChange
        Return Param
    End Function

    ''' <summary>
    ''' Places one singularity at Real + j·Imag; Cero chooses a zero, and otherwise it is a pole.
    ''' CreateSing(-1000, 0, False, fn), for example, adds a real pole at -1000 to fn and shows it
    ''' in the tree and the list.
    ''' </summary>
    Private Function CreateSing(ByVal Real As Single, ByVal Imag As Single, ByVal Cero As Boolean, ByVal LapFn As LaplaceFunction) As Singularity
        If LapFn Is Nothing Then
            Stop : Return Nothing
        End If
        Dim Sing As Singularity = New GraphicsSingularity(Real, Imag)

        If Cero Then Sing.SingularitieType = SingType.Zero Else Sing.SingularitieType = SingType.Polo
        LapFn.Add(Sing)
        AddSing(Sing, LapFn)
        Return Sing
    End Function

    ''' <summary>
    ''' Builds the singularity and a second GraphicsSingularity whose Conjugate is set to it. Only
    ''' the first goes into the function, the tree and the list.
    ''' </summary>
    Private Function CreateConjugatedSings(ByVal Real As Single, ByVal Imag As Single, ByVal Cero As Boolean, ByVal LapFn As LaplaceFunction) As Singularity
        If LapFn Is Nothing Then
            Stop : Return Nothing
        End If
        Dim Sing As Singularity = New GraphicsSingularity(Real, Imag)


        If Cero Then Sing.SingularitieType = SingType.Zero Else Sing.SingularitieType = SingType.Polo
        Dim SingConj As New GraphicsSingularity
        SingConj.Conjugate = Sing
        'Agregamos el par cero conjugado
        LapFn.Add(Sing)
        AddSing(Sing, LapFn)
        Return Sing
    End Function

    ''' <summary>
    ''' The graph is removed from whichever visor holds it, then disposed. Its function no longer
    ''' maps to it (so it can be plotted again), and drops its calculation once it has no graph.
    ''' </summary>
    Private Sub RemoveGraph(ByVal Gov As GraphicsObjects.GraphOfVisorSimple)
        If intVisorM.Contains(Gov) Then
            intVisorM.Remove(Gov)
        End If
        If intVisor2CP.Contains(Gov) Then
            intVisor2CP.Remove(Gov)
        End If
        If intVisorP.Contains(Gov) Then
            intVisorP.Remove(Gov)
        End If
        Gov.Dispose()
        ' The keys are copied to an array because entries are removed inside the loop.
        For Each fn As FunctionBase In htblfnSysC.Keys.ToArray
            If htblfnGoV.ContainsKey(fn) AndAlso htblfnGoV(fn) Is Gov Then htblfnGoV.Remove(fn)
            If htblfnGoVP.ContainsKey(fn) AndAlso htblfnGoVP(fn) Is Gov Then htblfnGoVP.Remove(fn)
            ' A function keeps its calculation while either graph remains. Removing only its
            ' module graph leaves the calculation for the phase graph; removing both drops it.
            If Not htblfnGoV.ContainsKey(fn) AndAlso Not htblfnGoVP.ContainsKey(fn) Then htblfnSysC.Remove(fn)
        Next
    End Sub

    Private Sub RemoveFunction()
        If Fn Is Nothing Then Exit Sub 'No hay nada para borrar
        RemoveFunction(Fn)
    End Sub

    ''' <summary>
    ''' Looks up the module graph, if there is one, and hands it to the overload that confirms and
    ''' removes.
    ''' </summary>
    Private Sub RemoveFunction(ByVal Fn As FunctionBase)
        ' Gov stays Nothing for a function without a module graph.
        Dim Gov As GraphicsObjects.GraphOfVisorSimple = Nothing
        htblfnGoV.TryGetValue(Fn, Gov)
        RemoveFunction(Fn, Gov)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes every graph of the function and its calculation. Its
    ''' node moves to the recycle bin, while the function stays in FunctionManager and in
    ''' htblObjNode.
    ''' </summary>
    Private Sub RemoveFunction(ByVal Fn As FunctionBase, ByVal Gov As GraphicsObjects.GraphOfVisorSimple)
        If MsgBox("Are you sure to remove selected Function :" & Fn.Name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub 'No Nos hemos arrepentido
        End If

        'Removemos el grafico (module and phase graphs, whichever exist; RemoveGraph drops them
        'from the tables), and the complex plane graph bound to the function
        If Gov IsNot Nothing Then RemoveGraph(Gov)
        If htblfnGoVP.ContainsKey(Fn) Then RemoveGraph(htblfnGoVP.Item(Fn))
        ' Complex-plane graphs are matched by their bound object, since AddFn2ComplexPlain records
        ' no mapping.
        For Each GoVCP As GraphicsObjects.GraphOfVisorSimple In intVisor2CP.ArrGraphs
            If GoVCP.BindedObject Is Fn Then RemoveGraph(GoVCP)
        Next

        'Removemos el sistema de control
        If htblfnSysC.ContainsKey(Fn) Then
            htblfnSysC.Remove(Fn)
        End If

        'Removemos el nodo
        If Not htblObjNode.ContainsKey(Fn) Then Stop 'hay algo mal
        Dim nd As TreeNode = htblObjNode.Item(Fn)
        ' The node moves rather than being deleted. The Parseable Functions listing in AfterSelect
        ' then skips it because its parent is the recycle bin.
        MoveNode(tnRecycleBin, nd)
    End Sub

    ''' <summary>
    ''' Laplace functions go through the same removal path as parseable ones, confirmation included.
    ''' </summary>
    Private Sub RemoveLaplaceFunction()
        If LapFn Is Nothing Then Exit Sub 'No hay nada para borrar
        RemoveFunction(LapFn)
    End Sub

    ''' <summary>
    ''' Takes the selected singularity out of the current Laplace function and moves its node to the
    ''' recycle bin. Nothing happens when the singularity is not in that function.
    ''' </summary>
    Public Sub RemoveSing()
        If LapFn Is Nothing Then Exit Sub 'No hay nada para borrar
        If SelectedSing Is Nothing Then Exit Sub
        'Removemos el Sity seleccionado
        If LapFn.Contains(SelectedSing) Then
            LapFn.Remove(SelectedSing)

            'Removemos el nodo
            Dim nd As TreeNode = htblObjNode.Item(SelectedSing)
            MoveNode(tnRecycleBin, nd)
        End If
    End Sub

    ''' <summary>
    ''' Removes every singularity of the current Laplace function and moves each node that exists to
    ''' the recycle bin.
    ''' </summary>
    Public Sub ClearSings()
        If LapFn Is Nothing Then Exit Sub 'No hay nada para borrar
        'Removemos todos los Sings
        For Each Sing As Singularity In LapFn.Singularities
            LapFn.Remove(Sing)

            'Removemos el nodo (one per conjugated pair: the partner has none)
            If htblObjNode.ContainsKey(Sing) Then MoveNode(tnRecycleBin, htblObjNode.Item(Sing))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Moves a tab page from one tab control to another. Calling it again with the same arguments
    ''' changes nothing.
    ''' </summary>
    Public Sub ChangeTabPosition(ByVal OldTabCtrl As TabControl, ByVal NewTabCtrl As TabControl, ByVal TabPg As TabPage)
        If OldTabCtrl.TabPages.Contains(TabPg) Then
            OldTabCtrl.TabPages.Remove(TabPg)
        End If
        If Not NewTabCtrl.TabPages.Contains(TabPg) Then
            NewTabCtrl.TabPages.Add(TabPg)
        End If
    End Sub

    Public Sub AddTabPage(ByVal TabCtrl As TabControl, ByVal TabPg As TabPage)
        If Not TabCtrl.TabPages.Contains(TabPg) Then
            TabCtrl.TabPages.Add(TabPg)
        End If
    End Sub

    Public Sub RemoveTabPage(ByVal TabCtrl As TabControl, ByVal TabPg As TabPage)
        If TabCtrl.TabPages.Contains(TabPg) Then
            TabCtrl.TabPages.Remove(TabPg)
        End If
    End Sub

#Region "ToolStrip && Menú Events"
    Private Sub ToolStripMenuItemAddPole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddPole.Click
        ' Rnd() lies in [0, 1), and CInt rounds the product to a whole number from 0 to 100. A
        ' draw of 0.734, for example, puts a pole at -73.
        CreateSing(-CInt(Rnd() * 100), 0, False, LapFn)
    End Sub

    Private Sub AddCeroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCeroToolStripMenuItem.Click
        CreateSing(-CInt(Rnd() * 100), 0, True, LapFn)
    End Sub

    Private Sub AddConjugatedPolesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConjugatedPolesToolStripMenuItem.Click
        ' Each half of the pair gets its own draw: the real part falls between -100 and 0 and the
        ' imaginary part between 0 and 100.
        CreateConjugatedSings(-CInt(Rnd() * 100), CInt(Rnd() * 100), False, LapFn)
    End Sub

    Private Sub AddConjugatedCerosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConjugatedCerosToolStripMenuItem.Click
        CreateConjugatedSings(-CInt(Rnd() * 100), CInt(Rnd() * 100), True, LapFn)
    End Sub

    Private Sub AddLaplaceFuncionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddLaplaceFuncion.Click
        ' An unnamed Laplace function with Real set to 100.
        CreateLaplaceFunction("", 100)
    End Sub

    Private Sub AddFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFunction.Click
        CreateFunction()
    End Sub

    Private Sub ToolStripMenuItemRemoveFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRemoveFunction.Click
        RemoveFunction()
    End Sub

    ''' <summary>
    ''' File > New does the same. The nodes are copied first, since each removal moves one to the
    ''' recycle bin.
    ''' </summary>
    Private Sub ClearFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFunctionToolStripMenuItem.Click, NewToolStripMenuItem.Click
        ' Each function still brings up its own confirmation prompt.
        For Each nd As TreeNode In tnParseableFn.Nodes.Cast(Of TreeNode).Concat(tnLaplaceFn.Nodes.Cast(Of TreeNode)).ToArray
            RemoveFunction(CType(htblNodeObj(nd), FunctionBase))
        Next
    End Sub

    ''' <summary>
    ''' Acts on selectedObj, so it works for both parseable and Laplace functions, whichever is
    ''' selected.
    ''' </summary>
    Private Sub ToolStripMenuItemAddFn2Graph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFn2Graph.Click
        If TypeOf selectedObj Is CYSANEX.TopLevel.Parsing.FunctionBase Then
            AddFn2Graph(CType(selectedObj, CYSANEX.TopLevel.Parsing.FunctionBase))
        End If
    End Sub

    Private Sub AddFunctionToPhaseGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFunctionToPhaseGraph.Click
        ' The Fn field takes precedence over LapFn, and since SelectItm also stores Laplace
        ' functions in Fn, the last function selected usually wins.
        If Not Fn Is Nothing Then
            AddFn2PhaseGraph(Fn)
        ElseIf Not LapFn Is Nothing Then
            AddFn2PhaseGraph(LapFn)
        Else
            OnMessageReicived(Me, New MessageEventArgs("!Must select first a function!", MessageEventArgs.EMessageType.Error))
        End If
    End Sub

    Private Sub AddLaplaceFunctionToComplexPlainToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddLaplaceFunctionToComplexPlain.Click
        If Not LapFn Is Nothing Then
            AddFn2ComplexPlain(LapFn)
        End If
    End Sub

    ''' <summary>
    ''' Adds the selected singularity to the current Laplace function when it is not already there,
    ''' and moves its node under the function's node.
    ''' </summary>
    Private Sub AddSelectedSingToFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddSelectedSingToFunction.Click
        If LapFn Is Nothing Then Exit Sub
        If SelectedSing Is Nothing Then Exit Sub
        If Not LapFn.Contains(SelectedSing) Then
            LapFn.Add(SelectedSing)
            Dim nd As TreeNode = htblObjNode.Item(SelectedSing)
            nd.Remove()
            Dim ndFn As TreeNode = htblObjNode.Item(LapFn)
            MoveNode(ndFn, nd)
        End If
    End Sub

    ''' <summary>
    ''' Two menu items share this handler. It acts only when the selected object is a graph.
    ''' </summary>
    Private Sub ToolStripMenuItemRemoveGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveGraphToolStripMenuItem.Click, ToolStripMenuItem5.Click
        If TypeOf selectedObj Is GraphicsObjects.GraphOfVisorSimple Then
            If MsgBox("Are you sure to remove selected Graph?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
            RemoveGraph(CType(selectedObj, GraphicsObjects.GraphOfVisorSimple))
        End If
    End Sub

    Private Sub RemoveLaplaceFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveLaplaceFunctionToolStripMenuItem.Click
        RemoveLaplaceFunction()
    End Sub

    ''' <summary>
    ''' Clears the list first. A folder node empties the property grid, and the Parseable Functions
    ''' folder also lists every function the tree knows that is not in the recycle bin, Laplace ones
    ''' included. An object node is passed to SelectItm.
    ''' </summary>
    Private Sub TreeViewItems_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewItems.AfterSelect
        ListViewSubItems.Clear()
        If Not htblNodeObj.ContainsKey(e.Node) Then   'intentamos ver si e.Node es un parentnode
            PropertyGrid1.SelectedObject = Nothing
            If e.Node Is tnParseableFn Then
                Dim key As Object
                Dim itm As ListViewItem
                For Each key In htblObjNode.Keys  'LLenamos la lista con las funciones parseables
                    If TypeOf key Is CYSANEX.TopLevel.Parsing.FunctionBase Then
                        ' The empty branch skips functions whose node sits in the recycle bin.
                        If htblObjNode.Item(key).Parent Is tnRecycleBin Then  'Solo si no esta borrada
                        ElseIf TypeOf key Is [Function] Then
                            Dim Fn As CYSANEX.TopLevel.Parsing.FunctionBase = CType(key, CYSANEX.TopLevel.Parsing.FunctionBase)
                            itm = AddListViewItem(Fn.Name, Fn, ImageIndexes.ParseableFunction)
                        Else 'no es function es una Lapl_Function
                            Dim Fn As CYSANEX.TopLevel.Parsing.FunctionBase = CType(key, CYSANEX.TopLevel.Parsing.FunctionBase)
                            itm = AddListViewItem(Fn.Name, Fn, ImageIndexes.LaplaceFunction)
                        End If
                    End If
                Next
            End If
        Else
            SelectItm(htblNodeObj.Item(e.Node), TreeViewItems)
        End If
    End Sub

    ''' <summary>
    ''' A click on blank space leaves the selection unchanged. A Laplace function is selected
    ''' without rebuilding the singularity list, because the list is already showing it.
    ''' </summary>
    Private Sub ListViewSubItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewSubItems.SelectedIndexChanged
        If ListViewSubItems.SelectedItems.Count = 0 Then Exit Sub 'Se presiona sobre un blanco
        If Not htblListItmObj.ContainsKey(ListViewSubItems.SelectedItems.Item(0)) Then Stop : Exit Sub 'algo anda mal
        Dim Obj As Object = htblListItmObj.Item(ListViewSubItems.SelectedItems.Item(0))
        If TypeOf Obj Is LaplaceFunction Then
            SelectLaplaceFunction(CType(Obj, LaplaceFunction), False)
            TreeViewItems.SelectedNode = Nothing
        Else
            TreeViewItems.SelectedNode = Nothing
            SelectItm(htblListItmObj.Item(ListViewSubItems.SelectedItems.Item(0)), ListViewSubItems)
        End If
    End Sub

    Private Sub ToolStripButtonRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRun.Click
        ' With auto-refresh unchecked, RefreshAll does nothing, so this button computes nothing
        ' either.
        RefreshAll()
    End Sub

    Private Sub ToolStripButtonShowZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonShowZoom.Click
        ZoomToolBar.Visible = Not ZoomToolBar.Visible
    End Sub

    Private Sub ToolStripMenuItemClearSings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClearSings.Click
        If LapFn Is Nothing Then Exit Sub
        If MsgBox("Are you sure to remove all singularities from the selected Laplace Function?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ClearSings()
        End If
    End Sub

    Private Sub ToolStripMenuItemRemoveSings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRemoveSings.Click
        If LapFn Is Nothing Then Exit Sub
        If SelectedSing Is Nothing Then Exit Sub
        If MsgBox("Are you sure to remove selected singularity from the selected Laplace Function?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            RemoveSing()
        End If
    End Sub

    Private Sub ToolStripButtonSplitGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSplitGraph.Click
        SplitGraph()
    End Sub

    Private Sub ToolStripButtonShowCursorToolBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonShowCursorToolBar.Click
        CursorToolBar.Visible = ToolStripButtonShowCursorToolBar.Checked
    End Sub

#End Region

    Private Sub CreateParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCreateParameter.Click
        ' A new parameter starts at 1 and is shown in the property grid at once.
        Dim Param As Parameter = CreateParameter()
        Param.Real = 1
        selectedObj = Param
        PropertyGrid1.SelectedObject = Param
    End Sub

    ''' <summary>
    ''' Reacts only when the dropdown closes, so resetting SelectedIndex below does not start a new
    ''' prompt. Declining the switch puts the other index back; choosing Linear from Bode and
    ''' answering No, for example, returns to index 1 and PreviousOption stays 1.
    ''' </summary>
    Private Sub ToolStripComboBoxMainOptions_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToolStripComboBoxMainOptions.DropDownClosed
        If ToolStripComboBoxMainOptions.SelectedIndex = PreviousOption Then Return
        If ToolStripComboBoxMainOptions.SelectedIndex = 0 Then
            If MsgBox("Do you wish to set Linear Scales?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                LinearSettings()
            Else
                ToolStripComboBoxMainOptions.SelectedIndex = 1
            End If
        Else
            If MsgBox("Do you wish to set Logaritmic Scales for Bode Analisys?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                BodeSettings()
            Else
                ToolStripComboBoxMainOptions.SelectedIndex = 0
            End If
        End If
        PreviousOption = ToolStripComboBoxMainOptions.SelectedIndex
    End Sub

    ''' <summary>
    ''' Sweeps 1 Hz to 10 MHz and plots 100000/((1+z/1000)*(1+z/100000)) with real and imaginary
    ''' parts shown. dontRun is not set here, so AddFn2Graph computes at once.
    ''' </summary>
    Private Sub ToolStripMenuItem_ClickOpenLoopAmplifier(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOpenLoopAmplifier.Click
        SetXRanges(10000000, 1)
        Dim func As [Function] = CreateFunction()
        If FunctionManager.Contains("A") Then
            func.Name = "A"
        Else
            func.Name = "A" + ParameterBase.Count.ToString
        End If
        func.Name = "A"
        func.Parts(0).Expresion = "100000/((1+z/1000)*(1+z/100000))"
        func.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        Dim gov2 As GraphicsObjects.GraphOfVisorComplexS = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm
    End Sub

    ''' <summary>
    ''' Builds A, then B equal to a parameter, then D = 1 + A*B and Af = A/D, and puts the parameter
    ''' under logarithmic control from 0.0001 to 1. Near z = 0 with the parameter at 0.1, A is
    ''' 100000, D is 1 + 10000 = 10001 and Af is about 9.999.
    ''' </summary>
    Private Sub ToolStripMenuItem_ClickAmplifierWithFeedBack(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAmplifierWithFeedBack.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Dim func As [Function], Param As Parameter, name1 As String, name2 As String, name3 As String
        func = CreateFunction()
        If FunctionManager.Contains("A") Then
            func.Name = "A"
        Else
            func.Name = "A" + ParameterBase.Count.ToString
        End If
        func.Name = "A"
        func.Parts(0).Expresion = "100000/((1+z/1000)*(1+z/100000))"
        func.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        name1 = func.Name
        Dim gov2 As GraphicsObjects.GraphOfVisorComplexS = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        Param = CreateParameter()
        ' The name is "p" followed by ParameterBase.Count at this moment, and B's expression
        ' refers to the parameter by that name.
        Param.Name = "p" & ParameterBase.Count.ToString
        Param.Real = 0.1
        func = CreateFunction()
        func.Name = "B"
        func.Parts(0).Expresion = Param.Name
        func.Description = "Feedback transference"
        gov2 = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        ' CreateFunction stored B in the Fn field, so this picks up B's name.
        name2 = Me.Fn.Name

        'Calculamos la diferencia de retorno
        func = CreateFunction()
        func.Name = "D"
        func.Parts(0).Expresion = "1+" & name1 & "*" & name2
        func.Description = "Return Difference"
        name3 = func.Name


        func = CreateFunction()
        func.Name = "Af"
        func.Parts(0).Expresion = name1 & "/" & name3
        func.Description = "Amplifier with feedback transference"
        gov2 = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        ' The parameter is scanned over 0.0001..1 with a logarithmic response. dontRun is cleared
        ' only after this, so RefreshAll computes all four functions in one pass.
        Dim RMod As MidRange.ScanResponseModifier = AddParameterForControl(Param)
        RMod.Range = New CYSANEX.Math.RangeF(0.0001, 1)
        RMod.Alinearity = MidRange.ScanResponseModifier.Alinearities.Logarithmic
        dontRun = False
        RefreshAll()
    End Sub

    ''' <summary>
    ''' The Laplace version of the open-loop amplifier: gain 100000 with poles at 1 kHz and 100 kHz,
    ''' built by CreateLaplaceAmplifier.
    ''' </summary>
    Private Sub ToolStripMenuItem1OpenLoopAmplifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1OpenLoopAmplifier.Click
        dontRun = True
        Dim LapFn As LaplaceFunction = CreateLaplaceAmplifier(100000, 1000, 100000)
        LapFn.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        RefreshAll()
        dontRun = False
    End Sub

    ''' <summary>
    ''' Mixes Laplace and parseable functions. Laplace A (gain 100000, poles at -1000 and -100000)
    ''' and Laplace B (0.01) are handed to the root-locus toolbar, then the parseable D and Af are
    ''' built from their names.
    ''' </summary>
    Private Sub ToolStripMenuItemMixedAmplifierWithFeedBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMixedAmplifierWithFeedBack.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Dim LapFn As LaplaceFunction
        Dim LapFnFb As LaplaceFunction
        Dim func As [Function], funcAf As [Function], name1 As String
        Dim gov2 As GraphicsObjects.GraphOfVisorComplexS
        LapFn = CreateLaplaceFunction("A", 100000)
        LapFn.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        CreateSing(-1000, 0, False, LapFn)
        CreateSing(-100000, 0, False, LapFn)
        RLToolBar.LaplaceDirectObject = LapFn
        ' The text is assembled in two steps: "1+A*" here, and "+B" further down, giving D the
        ' expression "1+A*B".
        name1 = "1+" & LapFn.Name & "*"
        gov2 = CType(AddFn2Graph(LapFn), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        LapFnFb = CreateLaplaceFunction("B", 0.01)
        LapFnFb.Description = "Feedback transference"
        gov2 = CType(AddFn2Graph(LapFnFb), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm
        RLToolBar.LaplaceFeedbackObject = LapFnFb
        name1 += LapFnFb.Name

        'Calculamos la diferencia de retorno
        func = CreateFunction()
        func.Name = "D"
        func.Parts(0).Expresion = name1
        func.Description = "Return Difference"


        funcAf = CreateFunction()
        funcAf.Name = "Af"
        funcAf.Parts(0).Expresion = LapFn.Name & "/" & func.Name
        funcAf.Description = "Amplifier with feedback transference"
        gov2 = CType(AddFn2Graph(funcAf), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        ' The root locus searches over whatever the complex-plane visor currently shows.
        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea()

        dontRun = False


        RefreshAll()
    End Sub

    ''' <summary>
    ''' The Laplace LM741 model: gain 100000 with poles at 10 Hz and 5 MHz.
    ''' </summary>
    Private Sub ToolStripMenuItem1LM741_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1LM741.Click
        dontRun = True
        Dim LapFn As LaplaceFunction = CreateLaplaceAmplifier(100000, 10, 5000000.0F)
        LapFn.Description = "Open loop LM741 Operational Amplifier transference." & vbCrLf & _
                            "This amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 10Hz, and Second at 5MHzIn this case a Laplace Function was used"
        dontRun = False
        RefreshAll()
    End Sub

    ''' <summary>
    ''' The same LM741 model written as a parseable expression in z, with its poles at 10 and
    ''' 5000000.
    ''' </summary>
    Private Sub ToolStripMenuItemLM741_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLM741.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Dim func As [Function]
        func = CreateFunction()
        If FunctionManager.Contains("A") Then
            func.Name = "A"
        Else
            func.Name = "A" + ParameterBase.Count.ToString
        End If
        func.Name = "A"
        func.Parts(0).Expresion = "100000/((1+z/10)*(1+z/5000000))"
        func.Description = "Open loop LM741 Operational Amplifier transference." & vbCrLf & _
                            "This amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 10Hz, and Second at 5MHz" & vbCrLf & _
                            "In this case a Parseable Expresion - Function was used"
        Dim gov2 As GraphicsObjects.GraphOfVisorComplexS = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm
        dontRun = False
        RefreshAll()
    End Sub


#Region "Check menus for Testing"
#Region "Testing code for amplifiers"
#Region "Testing for new objects"
    ''' <summary>
    ''' Sets the sweep to 1 Hz..10 MHz, creates Laplace function A with the given gain and real
    ''' poles at -F1 and -F2, and plots it. It also sets the form field LapFn to the new function.
    ''' </summary>
    Private Function CreateLaplaceAmplifier(ByVal DCGain As Single, ByVal F1 As Single, ByVal f2 As Single) As LaplaceFunction
        SetXRanges(10000000, 1)
        LapFn = CreateLaplaceFunction("A", DCGain)
        With LapFn
            Call CreateSing(-F1, 0, False, LapFn)
            Call CreateSing(-f2, 0, False, LapFn)
            Call AddFn2Graph(LapFn)
        End With
        ' The function is already plotted, so AddFn2Graph returns the same module graph, and only
        ' its display switches to Fase.
        With AddFn2Graph(LapFn)
            .Show = EGraphShowOne.Fase
        End With
        Return LapFn
    End Function

    ''' <summary>
    ''' A new root locus is created first so that the direct and feedback assignments below go to
    ''' it. A has three real poles at -100, -1500 and -4000, and B is 0.01.
    ''' </summary>
    Private Sub ToolStripMenuItemAmplifierWith3Poles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAmplifierWith3Poles.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)
        Call CreateSing(-100, 0, False, Fn)
        Call CreateSing(-1500, 0, False, Fn)
        Call CreateSing(-4000, 0, False, Fn)

        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        Fn = CreateLaplaceFunction("B", 0.01)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        ' Once the root locus is computed, it may provide a global feedback function, which is
        ' then registered and plotted like any other.
        Call RLToolBar.GetRootLocus()

        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If
        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)

        ' Fn now holds B, reassigned a few lines up, so it is the feedback function that comes
        ' under parametric control, over 1e-6..1.
        With (ParamToolBar.Add(Fn))
            .Alinearity = 2
            .Range = New RangeF(0.000001, 1)
            .Enable = True
        End With

        dontRun = False
        Call Me.RefreshAll()

    End Sub

    ''' <summary>
    ''' The same construction as the three-pole demo, except that A has poles at -100 and -1500 and
    ''' zeros at +500 and -2500.
    ''' </summary>
    Private Sub ToolStripMenuItemUnrealAmplifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUnrealAmplifier.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)
        Call CreateSing(-100, 0, False, Fn)
        Call CreateSing(-1500, 0, False, Fn)
        Call CreateSing(500, 0, True, Fn)
        Call CreateSing(-2500, 0, True, Fn)

        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        Fn = CreateLaplaceFunction("B", 0.01)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If

        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)

        With (ParamToolBar.Add(Fn))
            .Alinearity = 2
            .Range = New RangeF(0.000001, 1)
            .Enable = True
        End With

        dontRun = False
        Call Me.RefreshAll()

    End Sub

    ''' <summary>
    ''' Two real poles at -100 and -4000, with no parametric control.
    ''' </summary>
    Private Sub ToolStripMenuItemAmplifierWith2Poles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAmplifierWith2Poles.Click
        dontRun = True
        SetXRanges(10000000, 1)

        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)

        Dim Singularitie As Math.Singularity
        Singularitie = CreateSing(-100, 0, False, Fn)
        Singularitie = CreateSing(-4000, 0, False, Fn)

        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        Fn = CreateLaplaceFunction("B", 0.01)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If

        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)
        dontRun = False
        Call Me.RefreshAll()
    End Sub

    ''' <summary>
    ''' A has one pole at -10. B (0.01) gets a pole at the origin.
    ''' </summary>
    Private Sub ToolStripMenuItemDerivador_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDerivador.Click
        dontRun = True
        SetXRanges(10000000, 1)

        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)
        Fn.BriefDescription = "Direct Amplifier Function"
        Fn.Description = "Direct Amplifier function, Emuling like LM741 Amplifier "
        Dim Singularitie As Math.Singularity
        Singularitie = CreateSing(-10, 0, False, Fn)
        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        Fn = CreateLaplaceFunction("B", 0.01)
        Fn.BriefDescription = "FeedBack Function"
        Fn.Description = "FeedBack Function for an Derivator Amplifier"
        Singularitie = CreateSing(0, 0, False, Fn)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If

        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)
        dontRun = False
        Call Me.RefreshAll()

    End Sub

    ''' <summary>
    ''' A has poles at -10 and -5000000. B (0.01) gets a zero at the origin.
    ''' </summary>
    Private Sub ToolStripMenuItemIntegrador_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemIntegrador.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)
        Fn.BriefDescription = "Direct Amplifier Function"
        Fn.Description = "Direct Amplifier function, Emuling like LM741 Amplifier "

        CreateSing(-10, 0, False, Fn)
        CreateSing(-5000000, 0, False, Fn)

        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        Fn = CreateLaplaceFunction("B", 0.01)
        Fn.BriefDescription = "FeedBack Function"
        Fn.Description = "FeedBack Function for an Integral Amplifier"

        CreateSing(0, 0, True, Fn)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If

        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)
        dontRun = False
        Call Me.RefreshAll()
    End Sub
#End Region
#End Region
#Region "Testing code for math functions"
    ''' <summary>
    ''' The sweep runs from -1 to 10, and the expression goes to the parser exactly as written.
    ''' </summary>
    Private Sub ToolStripMenuItemCosineFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCosineFunction.Click
        Call SetXRanges(10, -1)
        Dim Expresion As String
        Expresion = "cos(1,7153*x)"
        Dim Func As TopLevel.Parsing.Function = CreateFunction(Expresion)
        Func.Description = "This represent a simple Cosine function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    ''' <summary>
    ''' The same pattern for each math demo: set the X span, create a function, replace its
    ''' expression and plot its module.
    ''' </summary>
    Private Sub ToolStripMenuItemExponentialDecrecientFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExponentialDecrecientFunct.Click
        Call SetXRanges(10, -1)
        Dim Func As TopLevel.Parsing.Function = CreateFunction()
        Func.Parts(0).Expresion = "10*e^(-0,5*x)*sin(x)"
        Func.Description = "This represent a Sine exponencial decrecient function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    Private Sub ToolStripMenuItemStepFunctionAsX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemStepFunctionAsX2.Click
        Call SetXRanges(10, -1)
        Dim Func As TopLevel.Parsing.Function = CreateFunction()
        Func.Parts(0).Expresion = "esc(x-2)"
        Func.Description = "This represent a simple step function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    Private Sub RampFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RampFunctionToolStripMenuItem.Click
        Call SetXRanges(10, -1)
        Dim Func As TopLevel.Parsing.Function = CreateFunction()
        Func.Parts(0).Expresion = "ram(x)"
        Func.Description = "This represent a ramp function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    Private Sub ParabolicFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemParabolicFunction2.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function = CreateFunction()
        Func.Parts(0).Expresion = "0.1*z^2+z-10"
        Func.Description = "This represent Parabolic function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    ''' <summary>
    ''' The parameter is created and put under scanner control before the function, because the
    ''' expression names it.
    ''' </summary>
    Private Sub ToolStripMenuItemParabolicFunction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemParabolicFunction.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        With AddParameterForControl(Paramt)
            .Enable = True
        End With

        Func = CreateFunction()
        Func.Parts(0).Expresion = "0.1*z^2+z+" + Paramt.Name + "-10"
        Func.Description = "This represent Parabolic function"
        Grph = AddFn2Graph(Func)
        Grph.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    Private Sub ToolStripMenuItemOrder5PolinomicFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOrder5PolinomicFunction.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        With AddParameterForControl(Paramt)
            .Enable = True
        End With

        Func = CreateFunction()
        Func.Parts(0).Expresion = "0.0001*z^5+0.001*z^3+0.1*x^2+" + Paramt.Name + "-10"
        Func.Description = "This represent Parabolic function"

        Grph = AddFn2Graph(Func)
        Grph.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

    ''' <summary>
    ''' Scans the pulse-width parameter from 0.1 to 4 in 20 points and switches to split view. The
    ''' pulse is plotted in the module visor and its calculation is handed to the FFT toolbar, whose
    ''' output appears in the phase visor over -1..64.
    ''' </summary>
    Private Sub ToolStripMenuItemVariableWidthPulse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemVariableWidthPulse.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        With AddParameterForControl(Paramt)
            .Enable = True
        End With
        ParamToolBar.Scanner.ScannerProperties.Range = New RangeF(0.1, 4)
        ParamToolBar.Scanner.ScannerProperties.NumberOfPoints = 20
        ' Set after the range, which moves the enabled parameter to its minimum.
        Paramt.Real = 2

        Call SplitGraph(True)

        Func = CreateFunction()
        Func.Parts(0).Expresion = "pul(z/" + Paramt.Name + ")"
        Func.Description = "This represent Variable width Pulse function"

        Grph = AddFn2Graph(Func)

        Grph.Show = EGraphShowOne.Modul
        FFTToolBar.Visor = intVisorP
        intVisorP.XRange = New RangeF(-1, 64)

        ' The entry exists because AddFn2Graph registered the function's calculation just above.
        FFTToolBar.Add(htblfnSysC(Func))

    End Sub

#Region "Testing with 2 Orders Systems"
#Region "RLC system"
    ''' <summary>
    ''' Sweeps 0 to 2 ms with L = 1 mH and C = 1 µF, and puts R under control over 0.1..1000. At R =
    ''' 100, sigma = 1/(2·100·1e-6) = 5000 and Wo2 = 1/(1e-3·1e-6) = 1e9, so sigma² − Wo2 = 2.5e7 −
    ''' 1e9 is negative.
    ''' </summary>
    Private Sub ToolStripMenuItemRLCResonantCircuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRLCResonantCircuit.Click
        Call SetXRanges(0.002, 0)
        Dim Func3, Func4, FuncExp As TopLevel.Parsing.Function
        Dim Fn As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter("L")
        Paramt.Real = 0.001
        Paramt = CreateParameter("C")
        Paramt.Real = 0.000001
        Paramt = CreateParameter("R")
        Dim FuncSigma, FuncW0, FuncS1, FuncS2, FuncA1 As TopLevel.Parsing.Function
        With AddParameterForControl(Paramt)
            .Enable = True
            ' R takes the scanner's value one to one over the scanned range.
            .ControlerRange = New RangeF(0.1, 1000)
            .Range = .ControlerRange
        End With
        ParamToolBar.Scanner.ScannerProperties.Range = New RangeF(0.1, 1000)
        ParamToolBar.Scanner.ScannerProperties.NumberOfPoints = 40
        ' Set after the range, which moves the enabled parameter to its minimum; the scanner
        ' stands there too, so steps, Reset and Set to Max go from R = 100.
        ParamToolBar.Scanner.ScannerProperties.Value = 100
        Paramt.Real = 100

        Dim Descr As String
        Descr = "RLC Resonant Circuit." + vbCrLf + vbCrLf
        ' The transfer function is shown as a 3D module surface between BeginUpdate and EndUpdate.
        ' Only Vt is plotted in 2D; the intermediate functions are just registered.
        Fn = CreateFunction("R/(R*L*C*z^2+L*z+R)", "RLCinPlain", Descr)
        intD3DManager.BeginUpdate()
        intD3DManager.ComplexValueShowed = Math.ComplexTarget.[Module]
        Call Me.Show3DSelectedFunction(Fn)
        intD3DManager.EndUpdate()

        Descr = ""
        FuncSigma = CreateFunction("1/(2*R*C)", "sigma", Descr)
        FuncW0 = CreateFunction("1/(L*C)", "Wo2", "")
        ' S1 and S2 refer to sigma by its literal name, which matches the name given to FuncSigma.
        FuncS1 = CreateFunction("-" + FuncSigma.Name + "+sqr(sigma^2-" + FuncW0.Name + ")", "S1", "")
        FuncS2 = CreateFunction("-" + FuncSigma.Name + "-sqr(sigma^2-" + FuncW0.Name + ")", "S2", "")

        FuncA1 = CreateFunction("1/(L*C*" + FuncS1.Name + "*" + FuncS2.Name + ")", "A", "")
        Func3 = CreateFunction("1/(L*C*" + FuncS1.Name + "*(" + FuncS1.Name + "-" + FuncS2.Name + "))", "B", "")
        Func4 = CreateFunction("1/(L*C*" + FuncS2.Name + "*(" + FuncS2.Name + "-" + FuncS1.Name + "))", "D", "")

        FuncExp = CreateFunction(FuncA1.Name + "+" + Func3.Name + "*e^(" + FuncS1.Name + "*z)+" + Func4.Name + "*e^(" + FuncS2.Name + "*z)", "Vt", "")

        Grph = AddFn2Graph(FuncExp)
        Grph.Show = EGraphShowOne.Modul

    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Scans an offset parameter, plots the two overlapping sinc terms in 2D and draws the
    ''' function's module surface in 3D.
    ''' </summary>
    Private Sub ToolStripMenuItemSincWaves_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSincWaves.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        With AddParameterForControl(Paramt)
            .Enable = True
        End With

        Func = CreateFunction()
        Func.Parts(0).Expresion = "sinc(mod(z+" + Paramt.Name + "))+sinc(mod(z-" + Paramt.Name + "+20))"
        Func.Description = "This represent two 3D Sinc functions ovelapping it's self"

        Grph = AddFn2Graph(Func)
        Grph.Show = GraphicsObjects.EGraphShowOne.Modul

        intD3DManager.BeginUpdate()
        intD3DManager.ComplexValueShowed = Math.ComplexTarget.[Module]
        Call Me.Show3DSelectedFunction(Func)
    End Sub


#End Region
#End Region

    ''' <summary>
    ''' Every selection starts from this state, and SelectItm then re-enables only what applies to
    ''' the chosen object.
    ''' </summary>
    Public Sub DisableRemoveButtons()
        Me.ToolStripButtonShowExpresionEditor.Enabled = False
        Me.ToolStripMenuItemRemoveFunction.Enabled = False
        Me.RemoveLaplaceFunctionToolStripMenuItem.Enabled = False
        Me.RemoveParameterToolStripMenuItem.Enabled = False
        Me.RemoveGraphToolStripMenuItem.Enabled = False
        Me.ToolStripMenuItemRemoveSings.Enabled = False
        Me.ToolStripButtonShow3D.Enabled = False
    End Sub

    ''' <summary>
    ''' Sets the split button's state and then applies the matching layout.
    ''' </summary>
    Public Sub SplitGraph(ByVal Split As Boolean)
        Me.ToolStripButtonSplitGraph.Checked = Split
        Call SplitGraph()
    End Sub

    ''' <summary>
    ''' Unchecked means tab mode: the split container is hidden, the complex-plane and phase pages
    ''' sit in the viewer tabs, and the visors render into the first pair of controls. Checked means
    ''' split mode: both visors render into the split panels and the complex-plane page moves back
    ''' to the main tabs.
    ''' </summary>
    Public Sub SplitGraph()
        If Not ToolStripButtonSplitGraph.Checked Then
            Me.SplitContainerViewerSplit.Hide()
            ChangeTabPosition(TabControlMain, TabControlViewer, TabPageCP)
            AddTabPage(TabControlViewer, TabPagePhase)
            intVisorM.RenderControl = VisorCtlMod1
            intVisorP.RenderControl = VisorCtlPH1
            ToolStripButtonSplitGraph.Image = New Bitmap(Me.GetType, "Tabs.bmp")
            ToolStripButtonSplitGraph.ToolTipText = "Change to Tab mode - Separated Graphs"
        Else
            Me.SplitContainerViewerSplit.Show()
            ChangeTabPosition(TabControlViewer, TabControlMain, TabPageCP)
            RemoveTabPage(TabControlViewer, TabPagePhase)
            intVisorM.RenderControl = VisorCtlMod2
            intVisorP.RenderControl = VisorCtlPH2
            ToolStripButtonSplitGraph.Image = New Bitmap(Me.GetType, "Tiled.bmp")
            ToolStripButtonSplitGraph.ToolTipText = "Change to Mixed mode - Multi Graphs"
        End If
    End Sub

#Region "PROPERTIES"

#End Region


    ''' <summary>
    ''' The central router for selections. Select Case True runs only the first case that is true,
    ''' so an object matching two cases is handled by the earlier one. Any exception is swallowed
    ''' after a debugger break.
    ''' </summary>
    Public Sub SelectItm(ByVal sender As Object, ByVal Parent As Object)
        DisableRemoveButtons()


        Try
            Select Case True

                ' A visor lists its graphs. The zoom and cursor toolbars follow every visor except
                ' the complex-plane one.
                Case TypeOf sender Is Visor2DGoV

                    ListViewSubItems.Clear()

                    For Each c As GraphOfVisorSimple In DirectCast(sender, Visor2DGoV).ArrGraphs
                        AddListViewItem(c.Name, c, 0)
                    Next

                    selectedObj = sender

                    If Not sender Is intVisor2CP Then
                        ZoomToolBar.Visor = sender
                        CursorToolBar.Visor = sender
                    End If

                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case TypeOf sender Is FrameAxisProperties

                    selectedObj = sender
                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                ' The singularity becomes both the root-locus toolbar's singularity and
                ' SelectedSing, which the remove commands use.
                Case TypeOf sender Is Singularity

                    selectedObj = sender
                    RLToolBar.SelectedSingularity = CType((sender), Singularity)
                    SelectedSing = CType((sender), Singularity)
                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = sender
                    ToolStripMenuItemRemoveSings.Enabled = True
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case TypeOf sender Is FunctionBase

                    If TypeOf sender Is LaplaceFunction Then
                        SelectLaplaceFunction(CType((sender), LaplaceFunction), True)
                        ToolStripButtonShow3D.Enabled = True
                    ElseIf TypeOf sender Is [Function] Then
                        ToolStripButtonShowExpresionEditor.Enabled = True
                        ' The descriptor is built once, from the first Function selected, and
                        ' later selections only swap its function.
                        If FnProp Is Nothing Then
                            FnProp = New FunctionPropertiesDescriptor(CType(sender, [Function]))
                        End If
                        FnProp.SelectedFunction = CType(sender, [Function])
                        ' The FFT toolbar receives a calculation only for functions that have been
                        ' plotted.
                        If htblfnSysC.ContainsKey(CType(sender, FunctionBase)) Then
                            FFTToolBar.SelectedSystem = htblfnSysC(CType(sender, FunctionBase))
                        End If
                        FFTToolBar.SelectedFunction = CType(sender, FunctionBase)
                        If Not FRToolBar Is Nothing Then
                            FRToolBar.TemporalSelectedCalcObject = CType(sender, ICalcSC)
                        End If
                        ToolStripMenuItemRemoveFunction.Enabled = True
                        ParamToolBar.SelectedParameter = Nothing
                        RLToolBar.LaplaceSelectedObject = Nothing
                        PropertyGrid1.SelectedObject = FnProp
                        ' The same descriptor with another function: Mono's grid redraws only on
                        ' a refresh.
                        PropertyGrid1.Refresh()
                    End If

                    ' When the function has a module graph, the cursor toolbar moves to it.
                    If htblfnGoV.ContainsKey(CType(sender, FunctionBase)) Then
                        CursorToolBar.SelectedGoV = htblfnGoV(CType(sender, FunctionBase))
                    End If
                    selectedObj = sender
                    ' This runs for Laplace functions too, so Fn can hold a LaplaceFunction after
                    ' this point.
                    Fn = CType(sender, FunctionBase)
                    ToolStripButtonShow3D.Enabled = True

                Case TypeOf sender Is Parameter

                    selectedObj = sender
                    Pr = CType(sender, Parameter)
                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = sender

                Case TypeOf sender Is GraphOfVisorSimple

                    selectedObj = sender
                    CursorToolBar.SelectedGoV = CType(sender, GraphOfVisorSimple)
                    PropertyGrid1.SelectedObject = sender
                    RemoveGraphToolStripMenuItem.Enabled = True
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                ' Whichever linear scanner is selected, the descriptor always wraps MainScanner,
                ' and its edits reach OnScannerChange.
                Case TypeOf sender Is LinearSingleScanner

                    If SCProp Is Nothing Then
                        SCProp = New ScannerPropertiesDescriptor(MainScanner)
                        AddHandler SCProp.Change, AddressOf OnScannerChange
                    End If

                    PropertyGrid1.SelectedObject = SCProp
                    ToolStripMenuItemRemoveSings.Enabled = True
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case TypeOf sender Is ScanResponseModifier

                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                ' Lists one controller item per scanned target. The icon is taken from the
                ' target's tree node, or 9 when the target has no node.
                Case TypeOf sender Is ComplexMultiScanner

                    If ParamToolBar.Scanner.Count > 0 Then
                        Dim ntmp As System.Windows.Forms.TreeNode
                        For Each SRM As ScanResponseModifier In ParamToolBar.Scanner.Items
                            If htblObjNode.ContainsKey(SRM.Target) Then
                                ntmp = htblObjNode.Item(SRM.Target)
                                AddListViewItem(CType(SRM.Target, ParameterBase).Name & " Controller", SRM, ntmp.SelectedImageIndex)
                            Else
                                AddListViewItem(CType(SRM.Target, ParameterBase).Name & " Controller", SRM, 9)
                            End If
                        Next
                    End If

                    If ScProp2 Is Nothing Then
                        ScProp2 = New ScannerPropertiesDescriptorBase(ParamToolBar.Scanner.ScannerProperties)
                    End If

                    PropertyGrid1.SelectedObject = ScProp2
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case sender Is CursorToolBar
                    PropertyGrid1.SelectedObject = CursorToolBar.CursorProperties
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case TypeOf sender Is CursorBase
                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                ' Lists the root locus's direct, feedback and, when present, global feedback
                ' functions using the Laplace list icon.
                Case TypeOf sender Is RootLocusBase
                    PropertyGrid1.SelectedObject = sender
                    RLToolBar.SelectedRootLocus = CType(sender, RootLocusBase)
                    AddListViewItem(CType(RLToolBar.LaplaceDirectObject, FunctionBase).Name, RLToolBar.LaplaceDirectObject, 2)
                    AddListViewItem(CType(RLToolBar.LaplaceFeedbackObject, FunctionBase).Name, RLToolBar.LaplaceFeedbackObject, 2)
                    If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
                        AddListViewItem(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject.Name, RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject, 2)
                    End If

                Case TypeOf sender Is ID3DManagable
                    PropertyGrid1.SelectedObject = sender

                Case TypeOf sender Is FullD3DControl2
                    PropertyGrid1.SelectedObject = sender
                Case sender Is FRToolBar.RootFinderObject
                    PropertyGrid1.SelectedObject = FRToolBar.RootFinderObject
                Case TypeOf sender Is SpectrumContainer
                    PropertyGrid1.SelectedObject = sender
                ' Any type not handled above breaks into the debugger and leaves the selection
                ' unchanged.
                Case Else
                    Debugger.Break()
                    Exit Sub
            End Select
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' With ShowSingulaties set, the list is filled with the singularities that have tree nodes,
    ''' then the function becomes the current LapFn. The property grid, the root-locus toolbar and
    ''' the parametric toolbar all follow it.
    ''' </summary>
    Private Sub SelectLaplaceFunction(ByVal LapFn As LaplaceFunction, ByVal ShowSingulaties As Boolean)
        If ShowSingulaties Then
            If LapFn.SingCount > 0 Then
                Dim sing As Singularity
                For Each sing In LapFn.Singularities
                    ' As in the tree, one item per conjugated pair: the partner has no node.
                    If Not htblObjNode.ContainsKey(sing) Then Continue For
                    ' Icons: zero 7, conjugated zero 9, pole or any other non-zero type 6,
                    ' conjugated 8.
                    If sing.SingularitieType = SingType.Zero Then
                        If sing.IsConjugated Then
                            AddListViewItem(sing.Name, sing, 9)
                        Else
                            AddListViewItem(sing.Name, sing, 7)
                        End If
                    Else
                        If sing.IsConjugated Then
                            AddListViewItem(sing.Name, sing, 8)
                        Else
                            AddListViewItem(sing.Name, sing, 6)
                        End If
                    End If
                Next
            End If
        End If

        Me.LapFn = LapFn
        PropertyGrid1.SelectedObject = LapFn
        RLToolBar.LaplaceSelectedObject = LapFn
        ToolStripButtonShow3D.Enabled = True
        ParamToolBar.SelectedParameter = LapFn
        RemoveLaplaceFunctionToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' The tree and list selections are cleared first so that the property grid shows the item
    ''' clicked in the visor.
    ''' </summary>
    Public Sub onSelectItm(ByVal sender As Object, ByVal e As System.EventArgs)

        TreeViewItems.SelectedNode = Nothing
        ListViewSubItems.SelectedItems.Clear()
        SelectItm(sender, sender)

    End Sub

    ''' <summary>
    ''' Reacts only with auto-refresh on, outside a demo and for plotted functions. It updates the
    ''' current function field, recomputes the calculation bound to the module graph and redraws 3D
    ''' when the changed function is the one shown there.
    ''' </summary>
    Private Sub OnFunctionChange(ByVal sender As Object, ByVal e As EventArgs)

        If Not ToolStripButtonAutoRefresh2D.Checked Then
            Exit Sub
        End If

        If dontRun Then
            Exit Sub
        End If

        If Not TypeOf sender Is FunctionBase Then
            Debugger.Break()
            Exit Sub
        Else
            If Not htblfnGoV.ContainsKey(CType(sender, FunctionBase)) Then
                Exit Sub
            End If
        End If

        If TypeOf sender Is LaplaceFunction Then
            LapFn = CType(sender, LaplaceFunction)
        ElseIf TypeOf sender Is [Function] Then
            Fn = CType(sender, FunctionBase)
        Else
            If Not LapFn.Contains(CType(sender, Singularity)) Then
                Debugger.Break()
            End If
        End If

        Dim gov As GraphOfVisorSimple = htblfnGoV(CType(sender, FunctionBase))

        If gov Is Nothing Then
            Debugger.Break()
            MessageManager.Send(Me, New MessageEventArgs("Un error ocurrio al recuperar el GoV", MessageEventArgs.EMessageType.Alert_Error))
            Exit Sub
        Else
            ' The graph's bound object is the AutoSystemCalc that AddFn2Graph added to the visor.
            SystemCalc = CType(gov.BindedObject, AutoSystemCalc)
        End If

        SystemCalc.Storage()
        If sender Is Selected3Dfn Then
            Refresh3DGraph()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the node text in step with a rename, and also makes the renamed object current. Only
    ''' the node kept in htblObjNode changes, so extra nodes such as root-locus children keep their
    ''' old text.
    ''' </summary>
    Private Sub OnNameChange(ByVal sender As Object, ByVal e As EventArgs)

        'Search für node 4 change
        If TypeOf sender Is FunctionBase Then
            If TypeOf sender Is LaplaceFunction Then
                LapFn = CType(sender, LaplaceFunction)
            Else
                Fn = CType(sender, FunctionBase)
            End If
        ElseIf TypeOf sender Is Parameter Then
            Pr = CType(sender, Parameter)
        Else : Exit Sub
        End If

        If Not htblObjNode.ContainsKey(sender) Then
            Debugger.Break()
            Exit Sub
        End If

        Dim n As System.Windows.Forms.TreeNode = htblObjNode.Item(sender)
        ' Functions and parameters are both handled through ParameterBase, which supplies the
        ' name.
        n.Text = DirectCast(sender, ParameterBase).Name

    End Sub

    ''' <summary>
    ''' Copies the main scanner's range to both visors' X axes and then recomputes everything.
    ''' </summary>
    Private Sub OnScannerChange(ByVal sender As Object, ByVal e As EventArgs)
        intVisorM.XRange = CType(MainScanner, LinearSingleScanner).Range
        intVisorP.XRange = CType(MainScanner, LinearSingleScanner).Range

        RefreshAll()
    End Sub

    ''' <summary>
    ''' The new node goes under Controlled, named after the parameter, and assumes the parametric
    ''' toolbar's selection is the parameter just added.
    ''' </summary>
    Public Sub OnParamAdded(ByVal sender As Object, ByVal e As EventArgs) Handles ParamToolBar.ParamAdded
        If ParamToolBar.SelectedParameter Is Nothing Then
            Debugger.Break()
            Exit Sub
        End If
        AddSubNode(tnParamsControlled, ParamToolBar.SelectedParameter.Name, ParamToolBar.SelectedParameter, 5)
    End Sub

    ''' <summary>
    ''' Removes the node under Controlled by the parameter's name, using the same key that
    ''' OnParamAdded gave it.
    ''' </summary>
    Public Sub OnParamRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles ParamToolBar.ParamRemoved
        If ParamToolBar.SelectedParameter Is Nothing Then
            Debugger.Break()
            Exit Sub
        End If
        RemoveControledNode(ParamToolBar.SelectedParameter.Name, tnParamsControlled)
    End Sub

    ''' <summary>
    ''' Only cursors not yet in the tree get nodes, so repeated events never duplicate them.
    ''' </summary>
    Public Sub OnCursorAdded(ByVal sender As Object, ByVal e As EventArgs) Handles CursorToolBar.CursorAdded
        For Each crs As GraphicsUtilities.Cursor In CursorToolBar.Cursors
            If Not htblObjNode.ContainsKey(crs) Then
                AddSubNode(tnCursors, crs, crs.Name, 5)
            End If
        Next
    End Sub

    Private Sub OnFFTFunctionCreated(ByVal sender As Object, ByVal e As CollectionChangedEventArgs) Handles FFTToolBar.FunctionCreated
        ' Functions created by the FFT toolbar go through the same registration as any other
        ' function.
        AddFunction(CType(e.ObjectChanged, FunctionBase))
    End Sub

    Private Sub On3DVisor_change(ByVal sender As Object, ByVal e As EventArgs)
        Refresh3DGraph()
    End Sub

#Region "Manejo de la vista 3D de la función 4-Change"

    ''' <summary>
    ''' Does nothing but report when there is no 3D manager. A first function is stored and
    ''' subscribed; the same function keeps its subscription; a different one moves it. A Nothing
    ''' argument with nothing shown takes the middle branch, and the redraw then exits at once.
    ''' </summary>
    Private Sub Show3DSelectedFunction(ByVal Selected3Dfn As FunctionBase)
        If intD3DManager Is Nothing Then
            OnMessageReicived(Me, New MessageEventArgs("El entorno 3D no esta disponible", MessageEventArgs.EMessageType.Alert_Error))
            Exit Sub
        End If

        ' The function shown is stored and subscribed, so each later data change re-runs
        ' the 3D display through the button handler. And evaluates both operands.
        If Me.Selected3Dfn Is Nothing And Not Selected3Dfn Is Nothing Then
            Me.Selected3Dfn = Selected3Dfn
            AddHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        ElseIf Selected3Dfn Is Me.Selected3Dfn Then
        Else
            RemoveHandler Me.Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
            Me.Selected3Dfn = Selected3Dfn
            AddHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        End If

        Refresh3DGraph()
    End Sub
    ''' <summary>
    ''' Chooses the function to show: the current 3D function first, then the selected object, then
    ''' the Fn field. Because the current 3D function is never cleared, once set it always wins.
    ''' </summary>
    Private Sub Show3DSelectedFunction()
        If Not Selected3Dfn Is Nothing Then
            Show3DSelectedFunction(Selected3Dfn)
            Exit Sub
        End If
        If TypeOf selectedObj Is FunctionBase Then
            Show3DSelectedFunction(CType(selectedObj, FunctionBase))
            Exit Sub
        End If
        If TypeOf Fn Is FunctionBase Then
            Show3DSelectedFunction(Fn)
            Exit Sub
        End If
        OnMessageReicived(Me, New MessageEventArgs("Debe seleccionar antes una función", MessageEventArgs.EMessageType.Alert_Error))
    End Sub

    ''' <summary>
    ''' Samples the function on the manager's grid of (NXmax+1)×(NYmax+1) points. Index x maps to
    ''' x·dx + r.Min and index y to y·dy + q.Min, so index 0 sits at each range's minimum. All
    ''' values are written between BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub Refresh3DGraph()
        If Selected3Dfn Is Nothing Then Exit Sub
        Dim r As RangeF = intD3DManager.AnalisysArea.XRange
        Dim q As RangeF = intD3DManager.AnalisysArea.YRange
        Dim NXmax As Integer, NYmax As Integer

        NXmax = intD3DManager.ComplexPlainMatrix.GetUpperBound(0)
        NYmax = intD3DManager.ComplexPlainMatrix.GetUpperBound(1)

        Dim dx As Double = r.dx / NXmax
        Dim dy As Double = q.dx / NYmax

        intD3DManager.BeginUpdate()

        For x As Integer = 0 To NXmax
            For y As Integer = 0 To NYmax
                intD3DManager.SetComplexPlainValue(Selected3Dfn.Calc(New ComplexUndefinied(x * dx + r.Min, y * dy + q.Min)), x, y)
            Next
        Next
        intD3DManager.EndUpdate()

    End Sub

    ''' <summary>
    ''' Also runs on DataChange of the 3D function. Off the UI thread it queues the parameterless
    ''' overload; from the button with a function selected it shows that function; otherwise it
    ''' redraws through the fallback order.
    ''' </summary>
    Private Sub ToolStripButtonShow3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonShow3D.Click
        If Fn Is Nothing Then Exit Sub

        If Me.InvokeRequired Then
            DelPtr = New simpleDelegate(AddressOf Show3DSelectedFunction)
            BeginInvoke(DelPtr)
        ElseIf sender Is ToolStripButtonShow3D AndAlso TypeOf selectedObj Is FunctionBase Then
            Show3DSelectedFunction(CType(selectedObj, FunctionBase))
        Else
            Show3DSelectedFunction()
        End If
    End Sub

    ''' <summary>
    ''' Subscribes or unsubscribes the redraw on data change to match the button's checked state. It
    ''' does nothing until a 3D function exists.
    ''' </summary>
    Private Sub ToolStripButtonRefreshEnable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonRefreshEnable.Click
        If Selected3Dfn Is Nothing Then Exit Sub
        If ToolStripButtonRefreshEnable.Checked Then
            AddHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        Else
            RemoveHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        End If
    End Sub

    Private Sub ToolStripButtonAdjustAnalisys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonAdjustAnalisys.Click
        If intVisorM.GraphCount = 0 Then Exit Sub
        Dim c As GraphOfVisorSimple
        Dim sys As AutoSystemCalc
        ' Only functions plotted in intVisorM take the visor's X range, as it was shown when the
        ' button was pressed (each Storage re-fits the visor). Each such key must also be present
        ' in htblfnSysC.
        Dim rng As RangeF = intVisorM.XRange
        For Each key As FunctionBase In htblfnGoV.Keys
            c = htblfnGoV(key)
            If intVisorM.Contains(c) Then
                sys = CType(htblfnSysC(key), AutoSystemCalc)
                ' Every calculation built by AddFn2Graph has MainScanner as its Scanner, so the
                ' first assignment already moves the shared sweep, and each calculation is then
                ' reset and stored again.
                sys.Scanner.Range = rng
                sys.Reset()
                sys.Storage()
            End If
        Next
        intVisorM.Refresh()
    End Sub

    ''' <summary>
    ''' A click on the 3D control puts the 3D manager in the property grid and makes it the selected
    ''' object.
    ''' </summary>
    Private Sub FullD3DControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FullD3DControl1.Click
        If intD3DManager Is Nothing Then Exit Sub
        PropertyGrid1.SelectedObject = intD3DManager
        selectedObj = intD3DManager
    End Sub

    ''' <summary>
    ''' Acts on Enter only. It first tries a single value with a multiplier, which gives a range
    ''' built from the value and its negative on both axes; then a range, used for both axes; then a
    ''' full area. Text that fits none of these is ignored, while a parse exception clears the box.
    ''' </summary>
    Private Sub ToolStripComboBox3DLimits_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox3DLimits.KeyDown
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If ToolStripComboBox3DLimits.Text = "" Or Disable3DLimitChange Then Exit Sub

        Try
            Dim mult As Double = BVStrMath.DecodeMultiplos(ToolStripComboBox3DLimits.Text)
            If Not BVStrMath.Error Then
                Dim r As RangeF = New RangeF(mult, -mult)
                intD3DManager.AnalisysArea = New Areaf(r, r)
                ' The box is rewritten with the range's maximum, which is the form the up and down
                ' buttons read back first.
                ToolStripComboBox3DLimits.Text = r.Max.ToString
                Exit Sub
            End If

            Dim r2 As RangeF
            If r2.Parse(ToolStripComboBox3DLimits.Text) Then
                intD3DManager.AnalisysArea = New Areaf(r2, r2)
                Exit Sub
            End If

            Dim a As Areaf
            If a.Parse(ToolStripComboBox3DLimits.Text) Then
                intD3DManager.AnalisysArea = a
                Exit Sub
            End If
        Catch ex As Exception
            MessageManager.Send(Me, New MessageEventArgs("Hubo un error al procesar la expresión: " & ToolStripComboBox3DLimits.Text))
            ToolStripComboBox3DLimits.Text = ""
        End Try
    End Sub


    ''' <summary>
    ''' Reads the box in the same three forms as the Enter handler. Each bound is moved with
    ''' ChangeValueLog in the direction of the button pressed, then the new area is applied and
    ''' written back to the box.
    ''' </summary>
    Private Sub ToolStripButtonLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonLimitUp.Click, ToolStripButtonLimitDown.Click
        If ToolStripComboBox3DLimits.Text = "" Then Exit Sub

        Dim up As Boolean = sender Is ToolStripButtonLimitUp
        Try
            Dim mult As Double = BVStrMath.DecodeMultiplos(ToolStripComboBox3DLimits.Text)
            If Not BVStrMath.Error Then
                Dim r2 As RangeF
                r2.Max = CType(BVMathFunctions.ChangeValueLog(mult, up), Single)
                r2.Min = CType(BVMathFunctions.ChangeValueLog(-mult, up), Single)
                intD3DManager.AnalisysArea = New Areaf(r2, r2)
                ToolStripComboBox3DLimits.Text = r2.Max.ToString
                Exit Sub
            End If

            Dim r3 As RangeF
            If r3.Parse(ToolStripComboBox3DLimits.Text) Then
                r3.Max = CType(BVMathFunctions.ChangeValueLog(r3.Max, up), Single)
                r3.Min = CType(BVMathFunctions.ChangeValueLog(r3.Min, up), Single)
                intD3DManager.AnalisysArea = New Areaf(r3, r3)
                ToolStripComboBox3DLimits.Text = r3.ToString
                Exit Sub
            End If

            Dim a As Areaf
            If a.Parse(ToolStripComboBox3DLimits.Text) Then
                a.XMax = CType(BVMathFunctions.ChangeValueLog(a.XMax, up), Single)
                a.XMin = CType(BVMathFunctions.ChangeValueLog(a.XMin, up), Single)
                a.YMax = CType(BVMathFunctions.ChangeValueLog(a.YMax, up), Single)
                a.YMin = CType(BVMathFunctions.ChangeValueLog(a.YMin, up), Single)
                intD3DManager.AnalisysArea = a
                ToolStripComboBox3DLimits.Text = a.ToString
                Exit Sub
            End If
        Catch ex As Exception
            MessageManager.Send(Me, New MessageEventArgs("Hubo un error al procesar la expresión: " & ToolStripComboBox3DLimits.Text))
            ToolStripComboBox3DLimits.Text = ""
        End Try
    End Sub

#End Region 'Manejo de la vista 3D de la función f(t)

    ''' <summary>
    ''' Runs on an STA thread. The DirectX path shows the form, runs the framework's own loop and
    ''' returns its exit code; the other path uses Application.Run and returns 0.
    ''' </summary>
    <STAThread()> _
    Public Shared Function Main() As Integer

        If UseDirectX Then
            Application.EnableVisualStyles()
            Using framework As New Framework()
                Dim app As New FormBodeViewer(framework)

                framework.SetCursorSettings(True, True)
                app.Show()
                framework.MainLoop()
                Return framework.ExitCode
            End Using
        Else
            Dim form As New FormBodeViewer()
            Application.Run(form)
        End If
        Return 0
    End Function

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' The About form is created once and shown again on later clicks.
        If frmAbout Is Nothing Then
            frmAbout = New SecundaryForms.FrmAbout
        End If
        frmAbout.Show()
    End Sub

    Public Sub OnFullScreenClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles intFormFullScreen.FormClosing
        ' Adding the 3D control back to its tab takes it out of the closing full-screen form.
        TabPage3DGraph.Controls.Add(FullD3DControl1)
    End Sub

    ''' <summary>
    ''' X1, X2 and X4 scale the full-screen size to 1, 2 or 4 times the primary screen's working
    ''' area.
    ''' </summary>
    Private Sub ToolStripMenuItemFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemX4.Click, ToolStripMenuItemX2.Click, ToolStripMenuItemX1.Click
        If sender Is ToolStripMenuItemX1 Then
            FullScreen(1)
        ElseIf sender Is ToolStripMenuItemX2 Then
            FullScreen(2)
        ElseIf sender Is ToolStripMenuItemX4 Then
            FullScreen(4)
        Else
            FullScreen()
        End If
    End Sub

    Public Sub FullScreen()
        intFormFullScreen.HideEnable = True
        ' Moves the 3D control into the full-screen form, which shows it at its default size.
        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen()
    End Sub


#Region " Class Members "

#End Region

#Region " Form Elements Control "

    ''' <summary>
    ''' Adds or removes parser entries in the editor's User Functions group, removing by name. Any
    ''' other kind of collection change is ignored.
    ''' </summary>
    Private Sub OnParamChanged(ByVal sender As Object, ByVal e As CollectionChangedEventArgs)
        If e.Operation = CollectionChangedEventArgs.OperationTypes.Add Then
            cbItmMathFn.Add(CType(e.ObjectChanged, INameable))
        ElseIf e.Operation = CollectionChangedEventArgs.OperationTypes.Remove Then
            cbItmMathFn.Remove(CType(e.ObjectChanged, INameable).Name)
        End If
    End Sub

#Region " Logger "

    Private Sub btnClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearLog.Click
        TextBoxLog.Text = ""
    End Sub

    Private Sub ToolStripMenuItemListAvailableFunctions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemListAvailableFunctions.Click
        Dim buifc As BuitlInFunctionContainer
        ' Writes every built-in function, operators included, to the log and then moves to the
        ' info tab.
        For Each buifc In Parser.BuiltInFunctions
            Log(buifc.FunctionName + " - " + buifc.FunctionDescription)
        Next
        TabPageInfo.Select()
    End Sub

#End Region

#Region " Menu: File "

    ''' <summary>
    ''' The file last chosen by Save As or Open; Save writes to it.
    ''' </summary>
    Private strFileName As String

    Private Sub ToolStripMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click
        ' The first save has no file name yet, so it goes through Save As.
        If strFileName Is Nothing Then
            SaveAsToolStripMenuItem_Click(sender, e)
        Else
            saveXml(strFileName)
        End If
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        If dlg.ShowDialog() = DialogResult.OK Then
            strFileName = dlg.FileName
            saveXml(strFileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes each plotted function, meaning each key of htblfnGoV, to the file as its own XML
    ''' document using its runtime type. The documents follow one another in the same file, and
    ''' functions that were never plotted are left out.
    ''' </summary>
    Private Sub saveXml(ByVal FileName As String)
        If File.Exists(FileName) Then
            File.Delete(FileName)
        End If
        Dim sw As New StreamWriter(FileName)
        Dim xs As XmlSerializer
        Dim f As FunctionBase

        For Each f In htblfnGoV.Keys
            xs = New XmlSerializer(f.GetType)
            xs.Serialize(sw, f)
        Next
        sw.Close()
    End Sub

    Private Sub ToolStripButtonShowExpresionEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonShowExpresionEditor.Click
        If FnProp Is Nothing Then System.Diagnostics.Debugger.Break() : Exit Sub

        ' Loads the current descriptor's expression into the editor. ShowDialog blocks until the
        ' editor closes, and its change is applied by OnFormExpresionHide.
        FormPropertyEditorUI.Editor.Value = FnProp.Expresion
        FormPropertyEditorUI.Editor.Reload()
        AddHandler FormPropertyEditorUI.Editor.VisibleChanged, AddressOf OnFormExpresionHide
        FormPropertyEditorUI.Editor.ShowDialog() 'Here the excecution of Form flow stops
    End Sub
    ''' <summary>
    ''' Ignores the editor becoming visible. On hiding, it unsubscribes itself and applies the
    ''' edited expression unless the editor was cancelled.
    ''' </summary>
    Public Sub OnFormExpresionHide(ByVal sender As Object, ByVal e As EventArgs)
        If FormPropertyEditorUI.Editor.Visible Then
            Exit Sub
        End If
        RemoveHandler FormPropertyEditorUI.Editor.VisibleChanged, AddressOf OnFormExpresionHide
        If FnProp Is Nothing Then System.Diagnostics.Debugger.Break() : Exit Sub
        If Not FormPropertyEditorUI.Editor.IsCanceled Then
            FnProp.Expresion = FormPropertyEditorUI.Editor.Value
            PropertyGrid1.Refresh()
        End If
    End Sub

    Private Sub ToolStripMenuItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOpen.Click
        ' The chosen file becomes the target of later plain Saves.
        Dim dlg As New OpenFileDialog
        dlg.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        If dlg.ShowDialog() = DialogResult.OK Then
            strFileName = dlg.FileName
            openXml(strFileName)
        End If
    End Sub

    ''' <summary>
    ''' Reads back what saveXml wrote: each XML document in turn, its type from its root element,
    ''' added to the tree and the module graph. Anything else is refused with a message.
    ''' </summary>
    Private Sub openXml(ByVal FileName As String)
        Dim xs As XmlSerializer
        Dim xr As System.Xml.XmlReader
        Dim f As FunctionBase

        ' Splitting on the XML declaration removes it from each piece, so it is put back before
        ' parsing.
        For Each strDoc As String In File.ReadAllText(FileName).Split(New String() {"<?xml"}, StringSplitOptions.RemoveEmptyEntries)
            Try
                xr = System.Xml.XmlReader.Create(New StringReader("<?xml" & strDoc))
                xr.MoveToContent()
                ' Only a root element named after LaplaceFunction is read as one; any other root
                ' is read as a Function.
                If xr.Name = GetType(LaplaceFunction).Name Then
                    xs = New XmlSerializer(GetType(LaplaceFunction))
                Else
                    xs = New XmlSerializer(GetType([Function]))
                End If
                f = CType(xs.Deserialize(xr), FunctionBase)
            Catch ex As Exception
                ' Stops at the first document that fails. Documents read before it are already
                ' added and plotted.
                MessageManager.Send(Me, New MessageEventArgs("Not a functions file: " & FileName, MessageEventArgs.EMessageType.Alert_Error))
                Exit Sub
            End Try
            AddFunction(f)
            If TypeOf f Is LaplaceFunction Then
                For Each sng As Singularity In CType(f, LaplaceFunction).Singularities
                    ' One node per conjugated pair, on the first of the two.
                    If sng.IsConjugated AndAlso htblObjNode.ContainsKey(sng.Conjugate) Then Continue For
                    AddSing(sng, CType(f, LaplaceFunction))
                Next
            End If
            ' The function is plotted after its singularities are in place, and AddFn2Graph
            ' computes it unless dontRun is set.
            AddFn2Graph(f)
        Next
    End Sub

    Private Sub ToolStripButtonAutoRefresh2D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAutoRefresh2D.Click

    End Sub

#End Region

#Region " Menu: Toolbars "

    Private Sub ShowToolbarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoomToolbar.Click, ToolStripMenuItemRootFinderToolBar.Click, ToolStripMenuItemCursorToolBar.Click, ToolStripMenuItemFFTToolBar.Click, ParametricToolbarToolStripMenuItem.Click
        ' Each toolbar's visibility follows its menu item's checked state.
        Dim mnuItm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If sender Is ToolStripMenuItemCursorToolBar Then
            CursorToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemFFTToolBar Then
            FFTToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ParametricToolbarToolStripMenuItem Then
            ParamToolBar.ToolBarIsVisible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemZoomToolbar Then
            ZoomToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemRootFinderToolBar Then
            FRToolBar.Visible = mnuItm.Checked
        End If
    End Sub

#End Region

#End Region

#Region " Full Screen "

    ''' <summary>
    ''' Scales the primary screen's working area by size; with a 1920×1040 area, size 2 gives
    ''' 3840×2080. The 3D control moves into the full-screen form.
    ''' </summary>
    Public Sub FullScreen(ByVal size As Integer)
        'Cambiar Tipo a Windows para visualizar en pantalla completa
        intFormFullScreen.HideEnable = True

        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen(New Size(Screen.PrimaryScreen.WorkingArea.Width * size, Screen.PrimaryScreen.WorkingArea.Height * size))
    End Sub

    ''' <summary>
    ''' The same as the scaled overload, but shows the full-screen form at an explicit size.
    ''' </summary>
    Public Sub FullScreen(ByVal size As Size)
        'Cambiar Tipo a Windows para visualizar en pantalla completa
        intFormFullScreen.HideEnable = True

        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen(size)
    End Sub
#End Region

End Class
