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
