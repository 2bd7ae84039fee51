<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBodeViewer
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBodeViewer))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemSave = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemListAvailableFunctions = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolBarsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemZoomToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemRootFinderToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemCursorToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemFFTToolBar = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.SplitContainerForm = New System.Windows.Forms.SplitContainer
        Me.TabControlMain = New System.Windows.Forms.TabControl
        Me.TabPageMainControl = New System.Windows.Forms.TabPage
        Me.SplitContainerControl = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.TreeViewItems = New System.Windows.Forms.TreeView
        Me.ImageListTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.ListViewSubItems = New System.Windows.Forms.ListView
        Me.ImageListListView = New System.Windows.Forms.ImageList(Me.components)
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.TabPageInfo = New System.Windows.Forms.TabPage
        Me.btnClearLog = New System.Windows.Forms.Button
        Me.TextBoxLog = New System.Windows.Forms.TextBox
        Me.TabControlViewer = New System.Windows.Forms.TabControl
        Me.TabPageModule = New System.Windows.Forms.TabPage
        Me.SplitContainerViewerSplit = New System.Windows.Forms.SplitContainer
        Me.TabPagePhase = New System.Windows.Forms.TabPage
        Me.TabPageCP = New System.Windows.Forms.TabPage
        Me.TabPage3DGraph = New System.Windows.Forms.TabPage
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripDemos = New System.Windows.Forms.ToolStrip
        Me.ToolStripComboBoxMainOptions = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripDropDownButtonDemos2 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemCosineFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemExponentialDecrecientFunct = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemStepFunctionAsX2 = New System.Windows.Forms.ToolStripMenuItem
        Me.RampFunctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemParabolicFunction2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonDemos1 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItemOpenLoopAmplifier = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1LM741 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAmplifierWithFeedBack = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem1OpenLoopAmplifier = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemLM741 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemMixedAmplifierWithFeedBack = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonDemos3 = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItemAmplifierWith3Poles = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAmplifierWith2Poles = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemDerivador = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemIntegrador = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemUnrealAmplifier = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonParametric = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItemParabolic = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemParabolicFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemOrder5PolinomicFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemFFTAnalisys = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemVariableWidthPulse = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemFrequencyAnalisys = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemRLCResonantCircuit = New System.Windows.Forms.ToolStripMenuItem
        Me.DFunctionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSincWaves = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip3D = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonShow3D = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonRefreshEnable = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonFullScreen = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemX1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemX2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemX4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButtonShow3DValues = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBox3DLimits = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripButtonLimitUp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonLimitDown = New System.Windows.Forms.ToolStripButton
        Me.ToolStripFunctionsAndGraphs = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonFn = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemAddFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemRemoveFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearFunctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButtonShowExpresionEditor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonSingularities = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemAddLaplaceFuncion = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemRemoveSings = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemClearSings = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemAddPole = New System.Windows.Forms.ToolStripMenuItem
        Me.AddCeroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddConjugatedPolesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddConjugatedCerosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemAddSelectedSingToFunction = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveLaplaceFunctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDropDownButtonGraph = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemAddFn2Graph = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAddFunctionToPhaseGraph = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAddLaplaceFunctionToComplexPlain = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItemCreateParameter = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.RemoveParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonRun = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonAutoRefresh2D = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonSplitGraph = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonShowCursorToolBar = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonShowZoom = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonAdjustAnalisys = New System.Windows.Forms.ToolStripButton
        Me.RemoveGraphToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ParametricToolbarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.SplitContainerForm.Panel1.SuspendLayout()
        Me.SplitContainerForm.Panel2.SuspendLayout()
        Me.SplitContainerForm.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageMainControl.SuspendLayout()
        Me.SplitContainerControl.Panel1.SuspendLayout()
        Me.SplitContainerControl.Panel2.SuspendLayout()
        Me.SplitContainerControl.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.TabPageInfo.SuspendLayout()
        Me.TabControlViewer.SuspendLayout()
        Me.TabPageModule.SuspendLayout()
        Me.SplitContainerViewerSplit.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStripDemos.SuspendLayout()
        Me.ToolStrip3D.SuspendLayout()
        Me.ToolStripFunctionsAndGraphs.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.HelpToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(752, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.ToolStripMenuItem13, Me.ToolStripMenuItemOpen, Me.ToolStripMenuItem12, Me.ToolStripMenuItemSave, Me.SaveAsToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(120, 6)
        '
        'ToolStripMenuItemOpen
        '
        Me.ToolStripMenuItemOpen.Name = "ToolStripMenuItemOpen"
        Me.ToolStripMenuItemOpen.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItemOpen.Text = "Open"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(120, 6)
        '
        'ToolStripMenuItemSave
        '
        Me.ToolStripMenuItemSave.Name = "ToolStripMenuItemSave"
        Me.ToolStripMenuItemSave.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItemSave.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As..."
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.ToolStripMenuItemListAvailableFunctions})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ToolStripMenuItemListAvailableFunctions
        '
        Me.ToolStripMenuItemListAvailableFunctions.Name = "ToolStripMenuItemListAvailableFunctions"
        Me.ToolStripMenuItemListAvailableFunctions.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItemListAvailableFunctions.Text = "List Available Functions"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolBarsToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ToolBarsToolStripMenuItem
        '
        Me.ToolBarsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemZoomToolbar, Me.ToolStripMenuItemRootFinderToolBar, Me.ToolStripMenuItemCursorToolBar, Me.ToolStripMenuItemFFTToolBar, Me.ParametricToolbarToolStripMenuItem})
        Me.ToolBarsToolStripMenuItem.Name = "ToolBarsToolStripMenuItem"
        Me.ToolBarsToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ToolBarsToolStripMenuItem.Text = "Show/Hide ToolBars"
        '
        'ToolStripMenuItemZoomToolbar
        '
        Me.ToolStripMenuItemZoomToolbar.CheckOnClick = True
        Me.ToolStripMenuItemZoomToolbar.Name = "ToolStripMenuItemZoomToolbar"
        Me.ToolStripMenuItemZoomToolbar.Size = New System.Drawing.Size(179, 22)
        Me.ToolStripMenuItemZoomToolbar.Text = "Zoom Toolbar"
        '
        'ToolStripMenuItemRootFinderToolBar
        '
        Me.ToolStripMenuItemRootFinderToolBar.CheckOnClick = True
        Me.ToolStripMenuItemRootFinderToolBar.Name = "ToolStripMenuItemRootFinderToolBar"
        Me.ToolStripMenuItemRootFinderToolBar.Size = New System.Drawing.Size(179, 22)
        Me.ToolStripMenuItemRootFinderToolBar.Text = "Root Finder ToolBar"
        '
        'ToolStripMenuItemCursorToolBar
        '
        Me.ToolStripMenuItemCursorToolBar.CheckOnClick = True
        Me.ToolStripMenuItemCursorToolBar.Name = "ToolStripMenuItemCursorToolBar"
        Me.ToolStripMenuItemCursorToolBar.Size = New System.Drawing.Size(179, 22)
        Me.ToolStripMenuItemCursorToolBar.Text = "Cursor ToolBar"
        '
        'ToolStripMenuItemFFTToolBar
        '
        Me.ToolStripMenuItemFFTToolBar.CheckOnClick = True
        Me.ToolStripMenuItemFFTToolBar.Name = "ToolStripMenuItemFFTToolBar"
        Me.ToolStripMenuItemFFTToolBar.Size = New System.Drawing.Size(179, 22)
        Me.ToolStripMenuItemFFTToolBar.Text = "FFT ToolBar"
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanelVisible = False
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainerForm)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.StatusStrip1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(752, 427)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(752, 502)
        Me.ToolStripContainer1.TabIndex = 5
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripFunctionsAndGraphs)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip3D)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripMain)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStripDemos)
        '
        'SplitContainerForm
        '
        Me.SplitContainerForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerForm.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerForm.Name = "SplitContainerForm"
        '
        'SplitContainerForm.Panel1
        '
        Me.SplitContainerForm.Panel1.Controls.Add(Me.TabControlMain)
        '
        'SplitContainerForm.Panel2
        '
        Me.SplitContainerForm.Panel2.Controls.Add(Me.TabControlViewer)
        Me.SplitContainerForm.Size = New System.Drawing.Size(752, 405)
        Me.SplitContainerForm.SplitterDistance = 250
        Me.SplitContainerForm.TabIndex = 10
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageMainControl)
        Me.TabControlMain.Controls.Add(Me.TabPageInfo)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(250, 405)
        Me.TabControlMain.TabIndex = 11
        '
        'TabPageMainControl
        '
        Me.TabPageMainControl.Controls.Add(Me.SplitContainerControl)
        Me.TabPageMainControl.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMainControl.Name = "TabPageMainControl"
        Me.TabPageMainControl.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageMainControl.Size = New System.Drawing.Size(242, 379)
        Me.TabPageMainControl.TabIndex = 1
        Me.TabPageMainControl.Text = "Main"
        Me.TabPageMainControl.UseVisualStyleBackColor = True
        '
        'SplitContainerControl
        '
        Me.SplitContainerControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerControl.Name = "SplitContainerControl"
        Me.SplitContainerControl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerControl.Panel1
        '
        Me.SplitContainerControl.Panel1.Controls.Add(Me.SplitContainer4)
        '
        'SplitContainerControl.Panel2
        '
        Me.SplitContainerControl.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainerControl.Size = New System.Drawing.Size(236, 373)
        Me.SplitContainerControl.SplitterDistance = 149
        Me.SplitContainerControl.TabIndex = 3
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TreeViewItems)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.ListViewSubItems)
        Me.SplitContainer4.Size = New System.Drawing.Size(236, 149)
        Me.SplitContainer4.SplitterDistance = 112
        Me.SplitContainer4.TabIndex = 0
        '
        'TreeViewItems
        '
        Me.TreeViewItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewItems.ImageIndex = 0
        Me.TreeViewItems.ImageList = Me.ImageListTreeView
        Me.TreeViewItems.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewItems.Name = "TreeViewItems"
        Me.TreeViewItems.SelectedImageIndex = 0
        Me.TreeViewItems.Size = New System.Drawing.Size(112, 149)
        Me.TreeViewItems.TabIndex = 4
        '
        'ImageListTreeView
        '
        Me.ImageListTreeView.ImageStream = CType(resources.GetObject("ImageListTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTreeView.Images.SetKeyName(0, "BODE3.ICO")
        Me.ImageListTreeView.Images.SetKeyName(1, "fx.ico")
        Me.ImageListTreeView.Images.SetKeyName(2, "L.ico")
        Me.ImageListTreeView.Images.SetKeyName(3, "Param.ico")
        Me.ImageListTreeView.Images.SetKeyName(4, "Scaner2.ico")
        Me.ImageListTreeView.Images.SetKeyName(5, "Cursors.ico")
        Me.ImageListTreeView.Images.SetKeyName(6, "FFTBack.ico")
        Me.ImageListTreeView.Images.SetKeyName(7, "RecycledBin.bmp")
        Me.ImageListTreeView.Images.SetKeyName(8, "Pole3D.ico")
        Me.ImageListTreeView.Images.SetKeyName(9, "Cero3D.ico")
        Me.ImageListTreeView.Images.SetKeyName(10, "PolosConj2.ico")
        Me.ImageListTreeView.Images.SetKeyName(11, "CerosConj.ico")
        Me.ImageListTreeView.Images.SetKeyName(12, "singularities.ico")
        Me.ImageListTreeView.Images.SetKeyName(13, "RL.ico")
        Me.ImageListTreeView.Images.SetKeyName(14, "FRFalsePBack.ico")
        Me.ImageListTreeView.Images.SetKeyName(15, "UnknowComponent.ico")
        Me.ImageListTreeView.Images.SetKeyName(16, "")
        Me.ImageListTreeView.Images.SetKeyName(17, "Gauss3D64.ico")
        '
        'ListViewSubItems
        '
        Me.ListViewSubItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewSubItems.LargeImageList = Me.ImageListListView
        Me.ListViewSubItems.Location = New System.Drawing.Point(0, 0)
        Me.ListViewSubItems.Name = "ListViewSubItems"
        Me.ListViewSubItems.Size = New System.Drawing.Size(120, 149)
        Me.ListViewSubItems.SmallImageList = Me.ImageListListView
        Me.ListViewSubItems.TabIndex = 6
        Me.ListViewSubItems.UseCompatibleStateImageBehavior = False
        '
        'ImageListListView
        '
        Me.ImageListListView.ImageStream = CType(resources.GetObject("ImageListListView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListListView.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListListView.Images.SetKeyName(0, "Visor.ico")
        Me.ImageListListView.Images.SetKeyName(1, "fx.ico")
        Me.ImageListListView.Images.SetKeyName(2, "L.ico")
        Me.ImageListListView.Images.SetKeyName(3, "Param.ico")
        Me.ImageListListView.Images.SetKeyName(4, "Cursors.ico")
        Me.ImageListListView.Images.SetKeyName(5, "FFT.ICO")
        Me.ImageListListView.Images.SetKeyName(6, "Pole3D.ico")
        Me.ImageListListView.Images.SetKeyName(7, "Cero3D.ico")
        Me.ImageListListView.Images.SetKeyName(8, "PolosConj2.ico")
        Me.ImageListListView.Images.SetKeyName(9, "CerosConj.ico")
        Me.ImageListListView.Images.SetKeyName(10, "Scaner.ico")
        Me.ImageListListView.Images.SetKeyName(11, "WaveRead32.ico")
        Me.ImageListListView.Images.SetKeyName(12, "singularities.ico")
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(236, 220)
        Me.PropertyGrid1.TabIndex = 1
        '
        'TabPageInfo
        '
        Me.TabPageInfo.Controls.Add(Me.btnClearLog)
        Me.TabPageInfo.Controls.Add(Me.TextBoxLog)
        Me.TabPageInfo.Location = New System.Drawing.Point(4, 22)
        Me.TabPageInfo.Name = "TabPageInfo"
        Me.TabPageInfo.Size = New System.Drawing.Size(242, 375)
        Me.TabPageInfo.TabIndex = 2
        Me.TabPageInfo.Text = "Information"
        Me.TabPageInfo.UseVisualStyleBackColor = True
        '
        'btnClearLog
        '
        Me.btnClearLog.Location = New System.Drawing.Point(8, 9)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(51, 29)
        Me.btnClearLog.TabIndex = 1
        Me.btnClearLog.Text = "Clear"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'TextBoxLog
        '
        Me.TextBoxLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TextBoxLog.Location = New System.Drawing.Point(8, 44)
        Me.TextBoxLog.Multiline = True
        Me.TextBoxLog.Name = "TextBoxLog"
        Me.TextBoxLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxLog.Size = New System.Drawing.Size(231, 539)
        Me.TextBoxLog.TabIndex = 0
        '
        'TabControlViewer
        '
        Me.TabControlViewer.Controls.Add(Me.TabPageModule)
        Me.TabControlViewer.Controls.Add(Me.TabPagePhase)
        Me.TabControlViewer.Controls.Add(Me.TabPageCP)
        Me.TabControlViewer.Controls.Add(Me.TabPage3DGraph)
        Me.TabControlViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlViewer.Location = New System.Drawing.Point(0, 0)
        Me.TabControlViewer.Name = "TabControlViewer"
        Me.TabControlViewer.SelectedIndex = 0
        Me.TabControlViewer.Size = New System.Drawing.Size(498, 405)
        Me.TabControlViewer.TabIndex = 10
        '
        'TabPageModule
        '
        Me.TabPageModule.Controls.Add(Me.SplitContainerViewerSplit)
        Me.TabPageModule.Location = New System.Drawing.Point(4, 22)
        Me.TabPageModule.Name = "TabPageModule"
        Me.TabPageModule.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageModule.Size = New System.Drawing.Size(490, 379)
        Me.TabPageModule.TabIndex = 0
        Me.TabPageModule.Text = "Module"
        Me.TabPageModule.UseVisualStyleBackColor = True
        '
        'SplitContainerViewerSplit
        '
        Me.SplitContainerViewerSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerViewerSplit.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerViewerSplit.Name = "SplitContainerViewerSplit"
        Me.SplitContainerViewerSplit.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerViewerSplit.Panel1
        '
        Me.SplitContainerViewerSplit.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainerViewerSplit.Panel2
        '
        Me.SplitContainerViewerSplit.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainerViewerSplit.Size = New System.Drawing.Size(484, 373)
        Me.SplitContainerViewerSplit.SplitterDistance = 173
        Me.SplitContainerViewerSplit.TabIndex = 0
        '
        'TabPagePhase
        '
        Me.TabPagePhase.Location = New System.Drawing.Point(4, 22)
        Me.TabPagePhase.Name = "TabPagePhase"
        Me.TabPagePhase.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePhase.Size = New System.Drawing.Size(490, 375)
        Me.TabPagePhase.TabIndex = 1
        Me.TabPagePhase.Text = "Phase"
        Me.TabPagePhase.UseVisualStyleBackColor = True
        '
        'TabPageCP
        '
        Me.TabPageCP.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCP.Name = "TabPageCP"
        Me.TabPageCP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCP.Size = New System.Drawing.Size(490, 375)
        Me.TabPageCP.TabIndex = 2
        Me.TabPageCP.Text = "Complex Plane"
        Me.TabPageCP.UseVisualStyleBackColor = True
        '
        'TabPage3DGraph
        '
        Me.TabPage3DGraph.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3DGraph.Name = "TabPage3DGraph"
        Me.TabPage3DGraph.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3DGraph.Size = New System.Drawing.Size(490, 375)
        Me.TabPage3DGraph.TabIndex = 3
        Me.TabPage3DGraph.Text = "3D Graph"
        Me.TabPage3DGraph.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 405)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(752, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(411, 17)
        '
        'ToolStripDemos
        '
        Me.ToolStripDemos.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripDemos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxMainOptions, Me.ToolStripDropDownButtonDemos2, Me.ToolStripSplitButtonDemos1, Me.ToolStripSplitButtonDemos3, Me.ToolStripSplitButtonParametric})
        Me.ToolStripDemos.Location = New System.Drawing.Point(3, 50)
        Me.ToolStripDemos.Name = "ToolStripDemos"
        Me.ToolStripDemos.Size = New System.Drawing.Size(260, 25)
        Me.ToolStripDemos.TabIndex = 4
        '
        'ToolStripComboBoxMainOptions
        '
        Me.ToolStripComboBoxMainOptions.Name = "ToolStripComboBoxMainOptions"
        Me.ToolStripComboBoxMainOptions.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripDropDownButtonDemos2
        '
        Me.ToolStripDropDownButtonDemos2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButtonDemos2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCosineFunction, Me.ToolStripMenuItemExponentialDecrecientFunct, Me.ToolStripMenuItemStepFunctionAsX2, Me.RampFunctionToolStripMenuItem, Me.ToolStripMenuItemParabolicFunction2})
        Me.ToolStripDropDownButtonDemos2.Image = CType(resources.GetObject("ToolStripDropDownButtonDemos2.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonDemos2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonDemos2.Name = "ToolStripDropDownButtonDemos2"
        Me.ToolStripDropDownButtonDemos2.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButtonDemos2.ToolTipText = "2D - 3D single functions Demo"
        '
        'ToolStripMenuItemCosineFunction
        '
        Me.ToolStripMenuItemCosineFunction.Name = "ToolStripMenuItemCosineFunction"
        Me.ToolStripMenuItemCosineFunction.Size = New System.Drawing.Size(251, 22)
        Me.ToolStripMenuItemCosineFunction.Text = "Cosine function"
        '
        'ToolStripMenuItemExponentialDecrecientFunct
        '
        Me.ToolStripMenuItemExponentialDecrecientFunct.Name = "ToolStripMenuItemExponentialDecrecientFunct"
        Me.ToolStripMenuItemExponentialDecrecientFunct.Size = New System.Drawing.Size(251, 22)
        Me.ToolStripMenuItemExponentialDecrecientFunct.Text = "Exponential Decrecient Sine Func."
        '
        'ToolStripMenuItemStepFunctionAsX2
        '
        Me.ToolStripMenuItemStepFunctionAsX2.Name = "ToolStripMenuItemStepFunctionAsX2"
        Me.ToolStripMenuItemStepFunctionAsX2.Size = New System.Drawing.Size(251, 22)
        Me.ToolStripMenuItemStepFunctionAsX2.Text = "Step function as x = 2"
        '
        'RampFunctionToolStripMenuItem
        '
        Me.RampFunctionToolStripMenuItem.Name = "RampFunctionToolStripMenuItem"
        Me.RampFunctionToolStripMenuItem.Size = New System.Drawing.Size(251, 22)
        Me.RampFunctionToolStripMenuItem.Text = "Ramp function"
        '
        'ToolStripMenuItemParabolicFunction2
        '
        Me.ToolStripMenuItemParabolicFunction2.Name = "ToolStripMenuItemParabolicFunction2"
        Me.ToolStripMenuItemParabolicFunction2.Size = New System.Drawing.Size(251, 22)
        Me.ToolStripMenuItemParabolicFunction2.Text = "Parabolic function"
        '
        'ToolStripSplitButtonDemos1
        '
        Me.ToolStripSplitButtonDemos1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButtonDemos1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemOpenLoopAmplifier, Me.ToolStripMenuItem1LM741, Me.ToolStripMenuItemAmplifierWithFeedBack, Me.ToolStripMenuItem6, Me.ToolStripMenuItem1OpenLoopAmplifier, Me.ToolStripMenuItemLM741, Me.ToolStripMenuItem7, Me.ToolStripMenuItemMixedAmplifierWithFeedBack})
        Me.ToolStripSplitButtonDemos1.Image = CType(resources.GetObject("ToolStripSplitButtonDemos1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonDemos1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonDemos1.Name = "ToolStripSplitButtonDemos1"
        Me.ToolStripSplitButtonDemos1.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripSplitButtonDemos1.Text = "Bode Demos"
        '
        'ToolStripMenuItemOpenLoopAmplifier
        '
        Me.ToolStripMenuItemOpenLoopAmplifier.Name = "ToolStripMenuItemOpenLoopAmplifier"
        Me.ToolStripMenuItemOpenLoopAmplifier.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItemOpenLoopAmplifier.Text = "Open Loop Amplifier"
        '
        'ToolStripMenuItem1LM741
        '
        Me.ToolStripMenuItem1LM741.Name = "ToolStripMenuItem1LM741"
        Me.ToolStripMenuItem1LM741.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItem1LM741.Text = "LM741"
        '
        'ToolStripMenuItemAmplifierWithFeedBack
        '
        Me.ToolStripMenuItemAmplifierWithFeedBack.Name = "ToolStripMenuItemAmplifierWithFeedBack"
        Me.ToolStripMenuItemAmplifierWithFeedBack.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItemAmplifierWithFeedBack.Text = "Amplifier with FeedBack"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(234, 6)
        '
        'ToolStripMenuItem1OpenLoopAmplifier
        '
        Me.ToolStripMenuItem1OpenLoopAmplifier.Name = "ToolStripMenuItem1OpenLoopAmplifier"
        Me.ToolStripMenuItem1OpenLoopAmplifier.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItem1OpenLoopAmplifier.Text = "Open Loop Amplifier"
        '
        'ToolStripMenuItemLM741
        '
        Me.ToolStripMenuItemLM741.Name = "ToolStripMenuItemLM741"
        Me.ToolStripMenuItemLM741.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItemLM741.Text = "LM741"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(234, 6)
        '
        'ToolStripMenuItemMixedAmplifierWithFeedBack
        '
        Me.ToolStripMenuItemMixedAmplifierWithFeedBack.Name = "ToolStripMenuItemMixedAmplifierWithFeedBack"
        Me.ToolStripMenuItemMixedAmplifierWithFeedBack.Size = New System.Drawing.Size(237, 22)
        Me.ToolStripMenuItemMixedAmplifierWithFeedBack.Text = "Mixed Amplifier with FeedBack"
        '
        'ToolStripSplitButtonDemos3
        '
        Me.ToolStripSplitButtonDemos3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButtonDemos3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAmplifierWith3Poles, Me.ToolStripMenuItemAmplifierWith2Poles, Me.ToolStripMenuItem10, Me.ToolStripMenuItemDerivador, Me.ToolStripMenuItemIntegrador, Me.ToolStripMenuItem11, Me.ToolStripMenuItemUnrealAmplifier})
        Me.ToolStripSplitButtonDemos3.Image = CType(resources.GetObject("ToolStripSplitButtonDemos3.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonDemos3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonDemos3.Name = "ToolStripSplitButtonDemos3"
        Me.ToolStripSplitButtonDemos3.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripSplitButtonDemos3.ToolTipText = "Root Locus Demos"
        '
        'ToolStripMenuItemAmplifierWith3Poles
        '
        Me.ToolStripMenuItemAmplifierWith3Poles.Name = "ToolStripMenuItemAmplifierWith3Poles"
        Me.ToolStripMenuItemAmplifierWith3Poles.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItemAmplifierWith3Poles.Text = "Amplifier with 3 Poles"
        '
        'ToolStripMenuItemAmplifierWith2Poles
        '
        Me.ToolStripMenuItemAmplifierWith2Poles.Name = "ToolStripMenuItemAmplifierWith2Poles"
        Me.ToolStripMenuItemAmplifierWith2Poles.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItemAmplifierWith2Poles.Text = "Amplifier with 2 Poles"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(186, 6)
        '
        'ToolStripMenuItemDerivador
        '
        Me.ToolStripMenuItemDerivador.Name = "ToolStripMenuItemDerivador"
        Me.ToolStripMenuItemDerivador.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItemDerivador.Text = "Derivador"
        '
        'ToolStripMenuItemIntegrador
        '
        Me.ToolStripMenuItemIntegrador.Name = "ToolStripMenuItemIntegrador"
        Me.ToolStripMenuItemIntegrador.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItemIntegrador.Text = "Integrador"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(186, 6)
        '
        'ToolStripMenuItemUnrealAmplifier
        '
        Me.ToolStripMenuItemUnrealAmplifier.Name = "ToolStripMenuItemUnrealAmplifier"
        Me.ToolStripMenuItemUnrealAmplifier.Size = New System.Drawing.Size(189, 22)
        Me.ToolStripMenuItemUnrealAmplifier.Text = "Unreal Amplifier"
        '
        'ToolStripSplitButtonParametric
        '
        Me.ToolStripSplitButtonParametric.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButtonParametric.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemParabolic, Me.ToolStripMenuItemParabolicFunction, Me.ToolStripMenuItemOrder5PolinomicFunction, Me.ToolStripMenuItemFFTAnalisys, Me.ToolStripMenuItemVariableWidthPulse, Me.ToolStripMenuItemFrequencyAnalisys, Me.ToolStripMenuItemRLCResonantCircuit, Me.DFunctionsToolStripMenuItem, Me.ToolStripMenuItemSincWaves})
        Me.ToolStripSplitButtonParametric.Image = CType(resources.GetObject("ToolStripSplitButtonParametric.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonParametric.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonParametric.Name = "ToolStripSplitButtonParametric"
        Me.ToolStripSplitButtonParametric.Size = New System.Drawing.Size(32, 22)
        Me.ToolStripSplitButtonParametric.ToolTipText = "Parametric 2D - 3D functions Demos"
        '
        'ToolStripMenuItemParabolic
        '
        Me.ToolStripMenuItemParabolic.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ToolStripMenuItemParabolic.Name = "ToolStripMenuItemParabolic"
        Me.ToolStripMenuItemParabolic.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemParabolic.Text = "-Parametric functions-"
        '
        'ToolStripMenuItemParabolicFunction
        '
        Me.ToolStripMenuItemParabolicFunction.Name = "ToolStripMenuItemParabolicFunction"
        Me.ToolStripMenuItemParabolicFunction.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemParabolicFunction.Text = "Parabolic Function"
        '
        'ToolStripMenuItemOrder5PolinomicFunction
        '
        Me.ToolStripMenuItemOrder5PolinomicFunction.Name = "ToolStripMenuItemOrder5PolinomicFunction"
        Me.ToolStripMenuItemOrder5PolinomicFunction.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemOrder5PolinomicFunction.Text = "Order 5 polinomic function"
        '
        'ToolStripMenuItemFFTAnalisys
        '
        Me.ToolStripMenuItemFFTAnalisys.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ToolStripMenuItemFFTAnalisys.Name = "ToolStripMenuItemFFTAnalisys"
        Me.ToolStripMenuItemFFTAnalisys.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemFFTAnalisys.Text = "-FFT Analisys-"
        '
        'ToolStripMenuItemVariableWidthPulse
        '
        Me.ToolStripMenuItemVariableWidthPulse.Name = "ToolStripMenuItemVariableWidthPulse"
        Me.ToolStripMenuItemVariableWidthPulse.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemVariableWidthPulse.Text = "Variable width pulse"
        Me.ToolStripMenuItemVariableWidthPulse.ToolTipText = "Pulso con ancho variable"
        '
        'ToolStripMenuItemFrequencyAnalisys
        '
        Me.ToolStripMenuItemFrequencyAnalisys.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ToolStripMenuItemFrequencyAnalisys.Name = "ToolStripMenuItemFrequencyAnalisys"
        Me.ToolStripMenuItemFrequencyAnalisys.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemFrequencyAnalisys.Text = "-Frequency Analisys-"
        '
        'ToolStripMenuItemRLCResonantCircuit
        '
        Me.ToolStripMenuItemRLCResonantCircuit.Name = "ToolStripMenuItemRLCResonantCircuit"
        Me.ToolStripMenuItemRLCResonantCircuit.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemRLCResonantCircuit.Text = "RLC Resonant Circuit"
        '
        'DFunctionsToolStripMenuItem
        '
        Me.DFunctionsToolStripMenuItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DFunctionsToolStripMenuItem.Name = "DFunctionsToolStripMenuItem"
        Me.DFunctionsToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.DFunctionsToolStripMenuItem.Text = "-3D Functions-"
        '
        'ToolStripMenuItemSincWaves
        '
        Me.ToolStripMenuItemSincWaves.Name = "ToolStripMenuItemSincWaves"
        Me.ToolStripMenuItemSincWaves.Size = New System.Drawing.Size(218, 22)
        Me.ToolStripMenuItemSincWaves.Text = "3D Sinc Waves"
        '
        'ToolStrip3D
        '
        Me.ToolStrip3D.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip3D.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonShow3D, Me.ToolStripButtonRefreshEnable, Me.ToolStripButtonFullScreen, Me.ToolStripButtonShow3DValues, Me.ToolStripSeparator4, Me.ToolStripComboBox3DLimits, Me.ToolStripButtonLimitUp, Me.ToolStripButtonLimitDown})
        Me.ToolStrip3D.Location = New System.Drawing.Point(171, 0)
        Me.ToolStrip3D.Name = "ToolStrip3D"
        Me.ToolStrip3D.Size = New System.Drawing.Size(285, 25)
        Me.ToolStrip3D.TabIndex = 5
        '
        'ToolStripButtonShow3D
        '
        Me.ToolStripButtonShow3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShow3D.Image = CType(resources.GetObject("ToolStripButtonShow3D.Image"), System.Drawing.Image)
        Me.ToolStripButtonShow3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShow3D.Name = "ToolStripButtonShow3D"
        Me.ToolStripButtonShow3D.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShow3D.ToolTipText = "Draw - Update selected function in 3D Graph"
        '
        'ToolStripButtonRefreshEnable
        '
        Me.ToolStripButtonRefreshEnable.Checked = True
        Me.ToolStripButtonRefreshEnable.CheckOnClick = True
        Me.ToolStripButtonRefreshEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonRefreshEnable.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRefreshEnable.Image = CType(resources.GetObject("ToolStripButtonRefreshEnable.Image"), System.Drawing.Image)
        Me.ToolStripButtonRefreshEnable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRefreshEnable.Name = "ToolStripButtonRefreshEnable"
        Me.ToolStripButtonRefreshEnable.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRefreshEnable.ToolTipText = "AutoRefresh when function change"
        '
        'ToolStripButtonFullScreen
        '
        Me.ToolStripButtonFullScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFullScreen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemX1, Me.ToolStripMenuItemX2, Me.ToolStripMenuItemX4})
        Me.ToolStripButtonFullScreen.Image = CType(resources.GetObject("ToolStripButtonFullScreen.Image"), System.Drawing.Image)
        Me.ToolStripButtonFullScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFullScreen.Name = "ToolStripButtonFullScreen"
        Me.ToolStripButtonFullScreen.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripButtonFullScreen.Text = "Show Full Screen"
        '
        'ToolStripMenuItemX1
        '
        Me.ToolStripMenuItemX1.Name = "ToolStripMenuItemX1"
        Me.ToolStripMenuItemX1.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemX1.Text = "x1"
        '
        'ToolStripMenuItemX2
        '
        Me.ToolStripMenuItemX2.Name = "ToolStripMenuItemX2"
        Me.ToolStripMenuItemX2.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemX2.Text = "x2"
        '
        'ToolStripMenuItemX4
        '
        Me.ToolStripMenuItemX4.Name = "ToolStripMenuItemX4"
        Me.ToolStripMenuItemX4.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemX4.Text = "x4"
        '
        'ToolStripButtonShow3DValues
        '
        Me.ToolStripButtonShow3DValues.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShow3DValues.Image = CType(resources.GetObject("ToolStripButtonShow3DValues.Image"), System.Drawing.Image)
        Me.ToolStripButtonShow3DValues.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShow3DValues.Name = "ToolStripButtonShow3DValues"
        Me.ToolStripButtonShow3DValues.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShow3DValues.Text = "Show 3D values (if available)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripComboBox3DLimits
        '
        Me.ToolStripComboBox3DLimits.Name = "ToolStripComboBox3DLimits"
        Me.ToolStripComboBox3DLimits.Size = New System.Drawing.Size(121, 25)
        Me.ToolStripComboBox3DLimits.ToolTipText = "3D plain Limits." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Can be a Range like:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "10K;" & _
                "10K" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Or an Area like:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(10K;10K):(10K;10K)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Or" & _
                " for simetric limits just:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "10K"
        '
        'ToolStripButtonLimitUp
        '
        Me.ToolStripButtonLimitUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLimitUp.Image = CType(resources.GetObject("ToolStripButtonLimitUp.Image"), System.Drawing.Image)
        Me.ToolStripButtonLimitUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLimitUp.Name = "ToolStripButtonLimitUp"
        Me.ToolStripButtonLimitUp.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLimitUp.Text = "Incrementar Limites"
        '
        'ToolStripButtonLimitDown
        '
        Me.ToolStripButtonLimitDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLimitDown.Image = CType(resources.GetObject("ToolStripButtonLimitDown.Image"), System.Drawing.Image)
        Me.ToolStripButtonLimitDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLimitDown.Name = "ToolStripButtonLimitDown"
        Me.ToolStripButtonLimitDown.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonLimitDown.Text = "Decrementar Límites"
        '
        'ToolStripFunctionsAndGraphs
        '
        Me.ToolStripFunctionsAndGraphs.CanOverflow = False
        Me.ToolStripFunctionsAndGraphs.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripFunctionsAndGraphs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonFn, Me.ToolStripButtonShowExpresionEditor, Me.ToolStripSeparator5, Me.ToolStripButtonSingularities, Me.ToolStripDropDownButtonGraph, Me.ToolStripDropDownButton1})
        Me.ToolStripFunctionsAndGraphs.Location = New System.Drawing.Point(3, 25)
        Me.ToolStripFunctionsAndGraphs.Name = "ToolStripFunctionsAndGraphs"
        Me.ToolStripFunctionsAndGraphs.Size = New System.Drawing.Size(157, 25)
        Me.ToolStripFunctionsAndGraphs.TabIndex = 0
        '
        'ToolStripButtonFn
        '
        Me.ToolStripButtonFn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFn.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddFunction, Me.ToolStripMenuItem3, Me.ToolStripMenuItemRemoveFunction, Me.ClearFunctionToolStripMenuItem})
        Me.ToolStripButtonFn.Image = My.Resources.Resources.Graph2DBack
        Me.ToolStripButtonFn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFn.Name = "ToolStripButtonFn"
        Me.ToolStripButtonFn.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripButtonFn.ToolTipText = "Functions SubMenu"
        '
        'ToolStripMenuItemAddFunction
        '
        Me.ToolStripMenuItemAddFunction.Image = My.Resources.Resources.Parse
        Me.ToolStripMenuItemAddFunction.Name = "ToolStripMenuItemAddFunction"
        Me.ToolStripMenuItemAddFunction.Size = New System.Drawing.Size(167, 22)
        Me.ToolStripMenuItemAddFunction.Text = "Add Function"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(164, 6)
        '
        'ToolStripMenuItemRemoveFunction
        '
        Me.ToolStripMenuItemRemoveFunction.Image = My.Resources.Resources.RemoveFunct
        Me.ToolStripMenuItemRemoveFunction.Name = "ToolStripMenuItemRemoveFunction"
        Me.ToolStripMenuItemRemoveFunction.Size = New System.Drawing.Size(167, 22)
        Me.ToolStripMenuItemRemoveFunction.Text = "Remove Function"
        '
        'ClearFunctionToolStripMenuItem
        '
        Me.ClearFunctionToolStripMenuItem.Name = "ClearFunctionToolStripMenuItem"
        Me.ClearFunctionToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ClearFunctionToolStripMenuItem.Text = "Clear Functions"
        '
        'ToolStripButtonShowExpresionEditor
        '
        Me.ToolStripButtonShowExpresionEditor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowExpresionEditor.Image = CType(resources.GetObject("ToolStripButtonShowExpresionEditor.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowExpresionEditor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowExpresionEditor.Name = "ToolStripButtonShowExpresionEditor"
        Me.ToolStripButtonShowExpresionEditor.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShowExpresionEditor.Text = "Show Expresion Editor"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSingularities
        '
        Me.ToolStripButtonSingularities.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSingularities.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddLaplaceFuncion, Me.ToolStripMenuItem2, Me.ToolStripMenuItemRemoveSings, Me.ToolStripMenuItemClearSings, Me.ToolStripMenuItem1, Me.ToolStripMenuItemAddPole, Me.AddCeroToolStripMenuItem, Me.AddConjugatedPolesToolStripMenuItem, Me.AddConjugatedCerosToolStripMenuItem, Me.ToolStripMenuItem9, Me.ToolStripMenuItemAddSelectedSingToFunction, Me.RemoveLaplaceFunctionToolStripMenuItem})
        Me.ToolStripButtonSingularities.Image = CType(resources.GetObject("ToolStripButtonSingularities.Image"), System.Drawing.Image)
        Me.ToolStripButtonSingularities.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSingularities.Name = "ToolStripButtonSingularities"
        Me.ToolStripButtonSingularities.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripButtonSingularities.Text = "Singularities"
        Me.ToolStripButtonSingularities.ToolTipText = "Singularities SubMenu"
        '
        'ToolStripMenuItemAddLaplaceFuncion
        '
        Me.ToolStripMenuItemAddLaplaceFuncion.Image = CType(resources.GetObject("ToolStripMenuItemAddLaplaceFuncion.Image"), System.Drawing.Image)
        Me.ToolStripMenuItemAddLaplaceFuncion.Name = "ToolStripMenuItemAddLaplaceFuncion"
        Me.ToolStripMenuItemAddLaplaceFuncion.Size = New System.Drawing.Size(236, 22)
        Me.ToolStripMenuItemAddLaplaceFuncion.Text = "Add Laplace Function"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(233, 6)
        '
        'ToolStripMenuItemRemoveSings
        '
        Me.ToolStripMenuItemRemoveSings.Image = My.Resources.Resources.Delete
        Me.ToolStripMenuItemRemoveSings.Name = "ToolStripMenuItemRemoveSings"
        Me.ToolStripMenuItemRemoveSings.Size = New System.Drawing.Size(236, 22)
        Me.ToolStripMenuItemRemoveSings.Text = "Remove Singularity"
        '
        'ToolStripMenuItemClearSings
        '
        Me.ToolStripMenuItemClearSings.Name = "ToolStripMenuItemClearSings"
        Me.ToolStripMenuItemClearSings.Size = New System.Drawing.Size(236, 22)
        Me.ToolStripMenuItemClearSings.Text = "Clear Singularities"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(233, 6)
        '
        'ToolStripMenuItemAddPole
        '
        Me.ToolStripMenuItemAddPole.Image = My.Resources.Resources.Pole3D
        Me.ToolStripMenuItemAddPole.Name = "ToolStripMenuItemAddPole"
        Me.ToolStripMenuItemAddPole.Size = New System.Drawing.Size(236, 22)
        Me.ToolStripMenuItemAddPole.Text = "New Pole"
        '
        'AddCeroToolStripMenuItem
        '
        Me.AddCeroToolStripMenuItem.Image = My.Resources.Resources.Cero3D
        Me.AddCeroToolStripMenuItem.Name = "AddCeroToolStripMenuItem"
        Me.AddCeroToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AddCeroToolStripMenuItem.Text = "New Cero"
        '
        'AddConjugatedPolesToolStripMenuItem
        '
        Me.AddConjugatedPolesToolStripMenuItem.Image = My.Resources.Resources.PolosConj2
        Me.AddConjugatedPolesToolStripMenuItem.Name = "AddConjugatedPolesToolStripMenuItem"
        Me.AddConjugatedPolesToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AddConjugatedPolesToolStripMenuItem.Text = "New Conjugated Poles"
        '
        'AddConjugatedCerosToolStripMenuItem
        '
        Me.AddConjugatedCerosToolStripMenuItem.Image = My.Resources.Resources.CerosConj
        Me.AddConjugatedCerosToolStripMenuItem.Name = "AddConjugatedCerosToolStripMenuItem"
        Me.AddConjugatedCerosToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.AddConjugatedCerosToolStripMenuItem.Text = "New Conjugated Ceros"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(233, 6)
        '
        'ToolStripMenuItemAddSelectedSingToFunction
        '
        Me.ToolStripMenuItemAddSelectedSingToFunction.Name = "ToolStripMenuItemAddSelectedSingToFunction"
        Me.ToolStripMenuItemAddSelectedSingToFunction.Size = New System.Drawing.Size(236, 22)
        Me.ToolStripMenuItemAddSelectedSingToFunction.Text = "Add Selected Sing To Function"
        '
        'RemoveLaplaceFunctionToolStripMenuItem
        '
        Me.RemoveLaplaceFunctionToolStripMenuItem.Name = "RemoveLaplaceFunctionToolStripMenuItem"
        Me.RemoveLaplaceFunctionToolStripMenuItem.Size = New System.Drawing.Size(236, 22)
        Me.RemoveLaplaceFunctionToolStripMenuItem.Text = "Remove Laplace Function"
        '
        'ToolStripDropDownButtonGraph
        '
        Me.ToolStripDropDownButtonGraph.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButtonGraph.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddFn2Graph, Me.ToolStripMenuItemAddFunctionToPhaseGraph, Me.ToolStripMenuItemAddLaplaceFunctionToComplexPlain, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.ToolStripDropDownButtonGraph.Image = CType(resources.GetObject("ToolStripDropDownButtonGraph.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonGraph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonGraph.Name = "ToolStripDropDownButtonGraph"
        Me.ToolStripDropDownButtonGraph.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButtonGraph.Text = "Function & Graphs Options"
        '
        'ToolStripMenuItemAddFn2Graph
        '
        Me.ToolStripMenuItemAddFn2Graph.Name = "ToolStripMenuItemAddFn2Graph"
        Me.ToolStripMenuItemAddFn2Graph.Size = New System.Drawing.Size(285, 22)
        Me.ToolStripMenuItemAddFn2Graph.Text = "Add Function To Graph"
        '
        'ToolStripMenuItemAddFunctionToPhaseGraph
        '
        Me.ToolStripMenuItemAddFunctionToPhaseGraph.Name = "ToolStripMenuItemAddFunctionToPhaseGraph"
        Me.ToolStripMenuItemAddFunctionToPhaseGraph.Size = New System.Drawing.Size(285, 22)
        Me.ToolStripMenuItemAddFunctionToPhaseGraph.Text = "Add Function To Phase Graph"
        '
        'ToolStripMenuItemAddLaplaceFunctionToComplexPlain
        '
        Me.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.Name = "ToolStripMenuItemAddLaplaceFunctionToComplexPlain"
        Me.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.Size = New System.Drawing.Size(285, 22)
        Me.ToolStripMenuItemAddLaplaceFunctionToComplexPlain.Text = "Add Laplace Function To Complex Plain"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(282, 6)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(285, 22)
        Me.ToolStripMenuItem5.Text = "Remove Graph"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCreateParameter, Me.ToolStripMenuItem8, Me.RemoveParameterToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.ToolTipText = "Parameters SubMenu"
        '
        'ToolStripMenuItemCreateParameter
        '
        Me.ToolStripMenuItemCreateParameter.Name = "ToolStripMenuItemCreateParameter"
        Me.ToolStripMenuItemCreateParameter.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItemCreateParameter.Text = "Create Parameter"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(171, 6)
        '
        'RemoveParameterToolStripMenuItem
        '
        Me.RemoveParameterToolStripMenuItem.Name = "RemoveParameterToolStripMenuItem"
        Me.RemoveParameterToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.RemoveParameterToolStripMenuItem.Text = "Remove Parameter"
        '
        'ToolStripMain
        '
        Me.ToolStripMain.CanOverflow = False
        Me.ToolStripMain.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRun, Me.ToolStripButtonAutoRefresh2D, Me.ToolStripSeparator2, Me.ToolStripButtonSplitGraph, Me.ToolStripSeparator1, Me.ToolStripButtonShowCursorToolBar, Me.ToolStripButtonShowZoom, Me.ToolStripSeparator3, Me.ToolStripButtonAdjustAnalisys})
        Me.ToolStripMain.Location = New System.Drawing.Point(3, 0)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Size = New System.Drawing.Size(168, 25)
        Me.ToolStripMain.TabIndex = 3
        Me.ToolStripMain.Text = "ToolStrip1"
        '
        'ToolStripButtonRun
        '
        Me.ToolStripButtonRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRun.Image = CType(resources.GetObject("ToolStripButtonRun.Image"), System.Drawing.Image)
        Me.ToolStripButtonRun.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRun.Name = "ToolStripButtonRun"
        Me.ToolStripButtonRun.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRun.Text = "Run - Refresh 2D Functions"
        '
        'ToolStripButtonAutoRefresh2D
        '
        Me.ToolStripButtonAutoRefresh2D.Checked = True
        Me.ToolStripButtonAutoRefresh2D.CheckOnClick = True
        Me.ToolStripButtonAutoRefresh2D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonAutoRefresh2D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAutoRefresh2D.Image = CType(resources.GetObject("ToolStripButtonAutoRefresh2D.Image"), System.Drawing.Image)
        Me.ToolStripButtonAutoRefresh2D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAutoRefresh2D.Name = "ToolStripButtonAutoRefresh2D"
        Me.ToolStripButtonAutoRefresh2D.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonAutoRefresh2D.Text = "ToolStripButton1"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonSplitGraph
        '
        Me.ToolStripButtonSplitGraph.CheckOnClick = True
        Me.ToolStripButtonSplitGraph.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSplitGraph.Image = CType(resources.GetObject("ToolStripButtonSplitGraph.Image"), System.Drawing.Image)
        Me.ToolStripButtonSplitGraph.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSplitGraph.Name = "ToolStripButtonSplitGraph"
        Me.ToolStripButtonSplitGraph.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonSplitGraph.Text = "ToolStripButton4"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonShowCursorToolBar
        '
        Me.ToolStripButtonShowCursorToolBar.CheckOnClick = True
        Me.ToolStripButtonShowCursorToolBar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowCursorToolBar.Image = CType(resources.GetObject("ToolStripButtonShowCursorToolBar.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowCursorToolBar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowCursorToolBar.Name = "ToolStripButtonShowCursorToolBar"
        Me.ToolStripButtonShowCursorToolBar.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShowCursorToolBar.ToolTipText = "Show/Hide Cursor toolbar utility"
        '
        'ToolStripButtonShowZoom
        '
        Me.ToolStripButtonShowZoom.CheckOnClick = True
        Me.ToolStripButtonShowZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowZoom.Image = CType(resources.GetObject("ToolStripButtonShowZoom.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowZoom.Name = "ToolStripButtonShowZoom"
        Me.ToolStripButtonShowZoom.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonShowZoom.Text = "Show or Hide Zoom Toolbar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonAdjustAnalisys
        '
        Me.ToolStripButtonAdjustAnalisys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAdjustAnalisys.Image = CType(resources.GetObject("ToolStripButtonAdjustAnalisys.Image"), System.Drawing.Image)
        Me.ToolStripButtonAdjustAnalisys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAdjustAnalisys.Name = "ToolStripButtonAdjustAnalisys"
        Me.ToolStripButtonAdjustAnalisys.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonAdjustAnalisys.Text = "ToolStripButton1"
        Me.ToolStripButtonAdjustAnalisys.ToolTipText = "adjust limit function analisys to limit of visor"
        '
        'RemoveGraphToolStripMenuItem
        '
        Me.RemoveGraphToolStripMenuItem.Name = "RemoveGraphToolStripMenuItem"
        Me.RemoveGraphToolStripMenuItem.Size = New System.Drawing.Size(32, 19)
        '
        'ParametricToolbarToolStripMenuItem
        '
        Me.ParametricToolbarToolStripMenuItem.CheckOnClick = True
        Me.ParametricToolbarToolStripMenuItem.Name = "ParametricToolbarToolStripMenuItem"
        Me.ParametricToolbarToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ParametricToolbarToolStripMenuItem.Text = "Parametric Toolbar"
        '
        'FormBodeViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 526)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FormBodeViewer"
        Me.Text = "BodeViewer"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.SplitContainerForm.Panel1.ResumeLayout(False)
        Me.SplitContainerForm.Panel2.ResumeLayout(False)
        Me.SplitContainerForm.ResumeLayout(False)
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageMainControl.ResumeLayout(False)
        Me.SplitContainerControl.Panel1.ResumeLayout(False)
        Me.SplitContainerControl.Panel2.ResumeLayout(False)
        Me.SplitContainerControl.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.TabPageInfo.ResumeLayout(False)
        Me.TabPageInfo.PerformLayout()
        Me.TabControlViewer.ResumeLayout(False)
        Me.TabPageModule.ResumeLayout(False)
        Me.SplitContainerViewerSplit.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStripDemos.ResumeLayout(False)
        Me.ToolStripDemos.PerformLayout()
        Me.ToolStrip3D.ResumeLayout(False)
        Me.ToolStrip3D.PerformLayout()
        Me.ToolStripFunctionsAndGraphs.ResumeLayout(False)
        Me.ToolStripFunctionsAndGraphs.PerformLayout()
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonShowCursorToolBar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSplitGraph As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonShowZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripFunctionsAndGraphs As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageListTreeView As System.Windows.Forms.ImageList
    Friend WithEvents ImageListListView As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonSingularities As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemAddPole As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRemoveSings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClearSings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemAddLaplaceFuncion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddCeroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddConjugatedPolesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddConjugatedCerosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonFn As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemAddFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRemoveFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearFunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButtonGraph As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemAddFn2Graph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDemos As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSplitButtonDemos1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItemOpenLoopAmplifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAmplifierWithFeedBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonDemos3 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripDropDownButtonDemos2 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1LM741 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAddLaplaceFunctionToComplexPlain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemAddFunctionToPhaseGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripComboBoxMainOptions As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1OpenLoopAmplifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLM741 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemMixedAmplifierWithFeedBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCosineFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExponentialDecrecientFunct As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemStepFunctionAsX2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RampFunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemCreateParameter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemAddSelectedSingToFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveLaplaceFunctionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAmplifierWith3Poles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAmplifierWith2Poles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemDerivador As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemIntegrador As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemUnrealAmplifier As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip3D As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonShow3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRefreshEnable As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItemParabolicFunction2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonAutoRefresh2D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItemParabolic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemParabolicFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemOrder5PolinomicFunction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonParametric As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItemVariableWidthPulse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFFTAnalisys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFrequencyAnalisys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRLCResonantCircuit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAdjustAnalisys As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainerForm As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
    Friend WithEvents TabPageMainControl As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainerControl As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeViewItems As System.Windows.Forms.TreeView
    Friend WithEvents ListViewSubItems As System.Windows.Forms.ListView
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents TabControlViewer As System.Windows.Forms.TabControl
    Friend WithEvents TabPageModule As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainerViewerSplit As System.Windows.Forms.SplitContainer
    Friend WithEvents TabPagePhase As System.Windows.Forms.TabPage
    Friend WithEvents TabPageCP As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3DGraph As System.Windows.Forms.TabPage
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DFunctionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSincWaves As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPageInfo As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxLog As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuItemListAvailableFunctions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents ToolStripButtonFullScreen As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItemX1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemX2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemX4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonShow3DValues As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox3DLimits As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButtonLimitUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLimitDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonShowExpresionEditor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolBarsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemZoomToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemRootFinderToolBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCursorToolBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemFFTToolBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParametricToolbarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
