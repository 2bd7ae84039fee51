Imports CYSANEX.Math
Imports CYSANEX.Math.Base
Imports CYSANEX.Math.Solvers
Imports CYSANEX.Math.ComplexPolinomial.Forms

Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Parsing.Tokens
Imports CYSANEX.TopLevel.Parsing.Conditions

Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Laplace.ControlSystems

Imports GraphicsObjects
Imports GraphicsUtilities

Imports garviTor
Imports MidRange

Imports Microsoft.DirectX.Direct3D
Imports Microsoft.Samples.DirectX.UtilityToolkit
Imports CYSANEX.Test.ToolBarControls
Imports CYSANEX.Math.GenericFunctions


Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form

    Public Sub SelectItm(ByVal sender As Object, ByVal Parent As Object)
        ' Every remove button is disabled first, and each case re-enables only the ones that
        ' apply, so an unmatched or failing selection leaves them all off.
        DisableRemoveButtons()


        Try
            ' Select Case True takes the first true case, so an object that matches several
            ' types is handled only by the earliest case, and the order of cases matters.
            Select Case True

                Case TypeOf sender Is Visor2DGoV

                    ListViewSubItems.Clear()

                    For Each c As GraphOfVisorSimple In DirectCast(sender, Visor2DGoV).ArrGraphs
                        AddListViewItem(c.Name, c, 0)
                    Next

                    selectedObj = sender

                    ' intVisor2CP can be selected but never becomes the target of the zoom or
                    ' cursor toolbars.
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

                Case TypeOf sender Is Singularity

                    selectedObj = sender
                    RLToolBar.SelectedSingularity = CType((sender), Singularity)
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
                        ' One descriptor is created and reused. Only its SelectedFunction
                        ' changes, and the property grid shows the descriptor, not the
                        ' function itself.
                        If FnProp Is Nothing Then
                            FnProp = New FunctionPropertiesDescriptor(CType(sender, [Function]))
                        End If
                        FnProp.SelectedFunction = CType(sender, [Function])
                        ' Guarded lookup: a function without a system calc leaves the FFT
                        ' toolbar's previous system in place.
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
                    End If

                    ' A function with no graph keeps the cursor toolbar's current graph.
                    If htblfnGoV.ContainsKey(CType(sender, FunctionBase)) Then
                        CursorToolBar.SelectedGoV = htblfnGoV(CType(sender, FunctionBase))
                    End If
                    selectedObj = sender
                    Fn = CType(sender, FunctionBase)
                    ' 3D display is enabled for every function, whatever its kind.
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

                Case TypeOf sender Is LinearSingleScanner

                    ' The descriptor wraps MainScanner, not the sender, and is built once.
                    ' This way the Change handler is attached only once.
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

                Case TypeOf sender Is ComplexMultiScanner

                    ' Each controller is listed with the icon of its target's tree node,
                    ' falling back to image 9 when the target has no node.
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

                ' This is a reference comparison against the toolbar itself. It shows the
                ' cursor settings, not the toolbar.
                Case sender Is CursorToolBar
                    PropertyGrid1.SelectedObject = CursorToolBar.CursorProperties
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

                Case TypeOf sender Is CursorBase
                    PropertyGrid1.SelectedObject = sender
                    ParamToolBar.SelectedParameter = Nothing
                    RLToolBar.LaplaceSelectedObject = Nothing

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
                ' An unrecognised object leaves the property grid and toolbars as they were.
                Case Else
                    Debugger.Break()
                    Exit Sub
            End Select
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    Private Sub SelectLaplaceFunction(ByVal LapFn As LaplaceFunction, ByVal ShowSingulaties As Boolean)
        If ShowSingulaties Then
            If LapFn.SingCount > 0 Then
                Dim sing As Singularity
                For Each sing In LapFn.Singularities
                    ' Icons: zero 6, conjugated zero 8, pole or any other non-zero type 7,
                    ' conjugated 9.
                    If sing.SingularitieType = SingType.Zero Then
                        If sing.IsConjugated Then
                            AddListViewItem(sing.Name, sing, 8)
                        Else
                            AddListViewItem(sing.Name, sing, 6)
                        End If
                    Else
                        If sing.IsConjugated Then
                            AddListViewItem(sing.Name, sing, 9)
                        Else
                            AddListViewItem(sing.Name, sing, 7)
                        End If
                    End If
                Next
            End If
        End If

        PropertyGrid1.SelectedObject = LapFn
        RLToolBar.LaplaceSelectedObject = LapFn
        ToolStripButtonShow3D.Enabled = True
        ParamToolBar.SelectedParameter = LapFn
        RemoveLaplaceFunctionToolStripMenuItem.Enabled = True
    End Sub

    Public Sub onSelectItm(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Tree and list selections are cleared first, so they do not keep showing an item
        ' other than the one selected from outside. The sender is passed as its own parent.
        TreeViewItems.SelectedNode = Nothing
        ListViewSubItems.SelectedItems.Clear()
        SelectItm(sender, sender)

    End Sub

    Private Sub OnFunctionChange(ByVal sender As Object, ByVal e As EventArgs)

        ' Exit order: auto-refresh off, then the dontRun flag, then a sender that is not a
        ' function, then a function with no plotted graph.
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
            ' The graph's bound object must be an AutoSystemCalc, or this cast throws.
            SystemCalc = CType(gov.BindedObject, AutoSystemCalc)
        End If

        ' Storage recomputes the 2D data. The 3D surface is redrawn only when the changed
        ' function is the one on display.
        SystemCalc.Storage()
        If sender Is Selected3Dfn Then
            Refresh3DGraph()
        End If

    End Sub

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

        ' Only functions and parameters reach this point. The DirectCast below needs the
        ' sender to be a ParameterBase and to own a tree node.
        If Not htblObjNode.ContainsKey(sender) Then
            Debugger.Break()
            Exit Sub
        End If

        Dim n As System.Windows.Forms.TreeNode = htblObjNode.Item(sender)
        n.Text = DirectCast(sender, ParameterBase).Name

    End Sub

    Private Sub OnScannerChange(ByVal sender As Object, ByVal e As EventArgs)
        ' Both visors get the scanner's range, so their X axes stay aligned before everything
        ' is recomputed.
        intVisorM.XRange = CType(MainScanner, LinearSingleScanner).Range
        intVisorP.XRange = CType(MainScanner, LinearSingleScanner).Range

        RefreshAll()
    End Sub

    Public Sub OnParamAdded(ByVal sender As Object, ByVal e As EventArgs) Handles ParamToolBar.ParamAdded
        If ParamToolBar.SelectedParameter Is Nothing Then
            Debugger.Break()
            Exit Sub
        End If
        AddSubNode(tnParamsControlled, ParamToolBar.SelectedParameter.Name, ParamToolBar.SelectedParameter, 5)
    End Sub

    Public Sub OnParamRemoved(ByVal sender As Object, ByVal e As EventArgs) Handles ParamToolBar.ParamRemoved
        If ParamToolBar.SelectedParameter Is Nothing Then
            Debugger.Break()
            Exit Sub
        End If
        ' The node to remove is identified by the parameter's name, not by the object.
        RemoveControledNode(ParamToolBar.SelectedParameter.Name, tnParamsControlled)
    End Sub

    Public Sub OnCursorAdded(ByVal sender As Object, ByVal e As EventArgs) Handles CursorToolBar.CursorAdded
        ' Walks every cursor and adds only those without a node, so repeated events create no
        ' duplicates.
        For Each crs As GraphicsUtilities.Cursor In CursorToolBar.Cursors
            If Not htblObjNode.ContainsKey(crs) Then
                AddSubNode(tnCursors, crs, crs.Name, 5)
            End If
        Next
    End Sub

    Private Sub On3DVisor_change(ByVal sender As Object, ByVal e As EventArgs)
        Refresh3DGraph()
    End Sub

#Region "Manejo de la vista 3D de la función 4-Change"

    Private Sub Show3DSelectedFunction(ByVal Selected3Dfn As FunctionBase)
        If intD3DManager Is Nothing Then
            OnMessageReicived(Me, New MessageEventArgs("El entorno 3D no esta disponible", MessageEventArgs.EMessageType.Alert_Error))
            Exit Sub
        End If

        ' The first function shown is stored and subscribed, so each later data change re-runs
        ' the 3D display through the button handler. And evaluates both operands.
        If Me.Selected3Dfn Is Nothing And Not Selected3Dfn Is Nothing Then
            Me.Selected3Dfn = Selected3Dfn
            AddHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        ElseIf Selected3Dfn Is Me.Selected3Dfn Then
        ElseIf Selected3Dfn IsNot selectedObj Then
            RemoveHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
            Selected3Dfn = CType(selectedObj, FunctionBase)
            AddHandler Selected3Dfn.DataChange, AddressOf ToolStripButtonShow3D_Click
        End If

        Refresh3DGraph()
    End Sub
    ''' <summary>
    ''' Picks the function by priority: the one already shown in 3D, then the selected object,
    ''' then Fn. If none applies, it reports an error.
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
        ' TypeOf is False for Nothing, so this also skips an unset Fn.
        If TypeOf Fn Is FunctionBase Then
            Show3DSelectedFunction(Fn)
            Exit Sub
        End If
        OnMessageReicived(Me, New MessageEventArgs("Debe seleccionar antes una función", MessageEventArgs.EMessageType.Alert_Error))
    End Sub

    Private Sub Refresh3DGraph()
        If Selected3Dfn Is Nothing Then Exit Sub
        Dim r As RangeF = intD3DManager.AnalisysArea.XRange
        Dim q As RangeF = intD3DManager.AnalisysArea.YRange
        Dim NXmax As Integer, NYmax As Integer

        NXmax = intD3DManager.ComplexPlainMatrix.GetUpperBound(0)
        NYmax = intD3DManager.ComplexPlainMatrix.GetUpperBound(1)

        ' The last column is sampled at r.Min + r.dx, and row y at q.Min + y * dy; with an
        ' upper bound of 100 and r.dx = 20 the step is 0.2. An upper bound of 0 makes the step
        ' infinite and the samples NaN.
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
    ''' This handler is also attached to DataChange of the 3D function, which may be raised off
    ''' the UI thread. In that case it is queued with BeginInvoke and runs later, not before
    ''' this call returns. It does nothing while Fn is Nothing, even if a 3D function is set.
    ''' </summary>
    Private Sub ToolStripButtonShow3D_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonShow3D.Click
        If Fn Is Nothing Then Exit Sub

        If Me.InvokeRequired Then
            DelPtr = New simpleDelegate(AddressOf Show3DSelectedFunction)
            BeginInvoke(DelPtr)
        Else
            Show3DSelectedFunction()
        End If
    End Sub

    Private Sub ToolStripButtonRefreshEnable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonRefreshEnable.Click
        If Selected3Dfn Is Nothing Then Exit Sub
        ' The checked state decides whether data changes of the 3D function redraw it.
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
        ' Only functions plotted in intVisorM take the visor's current X range. Each such key
        ' must also be present in htblfnSysC.
        For Each key As FunctionBase In htblfnGoV.Keys
            c = htblfnGoV(key)
            If intVisorM.Contains(c) Then
                sys = CType(htblfnSysC(key), AutoSystemCalc)
                sys.Scanner.Range = intVisorM.XRange
                sys.Storage()
            End If
        Next
        intVisorM.Refresh()
    End Sub

    Private Sub FullD3DControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FullD3DControl1.Click
        If intD3DManager Is Nothing Then Exit Sub
        PropertyGrid1.SelectedObject = intD3DManager
        selectedObj = intD3DManager
    End Sub

    Private Sub ToolStripComboBox3DLimits_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox3DLimits.KeyDown
        ' Only Enter applies the text. Empty text or the Disable3DLimitChange flag blocks it.
        If Not e.KeyCode = Keys.Enter Then Exit Sub
        If ToolStripComboBox3DLimits.Text = "" Or Disable3DLimitChange Then Exit Sub

        Try
            ' Formats are tried in order: a single value m, which sets m and -m on both axes
            ' and rewrites the text to the maximum; then one range used for both axes; then a
            ' full area. Text that matches none of these changes nothing and shows no message.
            Dim mult As Double = BVStrMath.DecodeMultiplos(ToolStripComboBox3DLimits.Text)
            If Not BVStrMath.Error Then
                Dim r As RangeF = New RangeF(mult, -mult)
                intD3DManager.AnalisysArea = New Areaf(r, r)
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


    Private Sub ToolStripButtonLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonLimitUp.Click, ToolStripButtonLimitDown.Click
        If ToolStripComboBox3DLimits.Text = "" Then Exit Sub

        ' Both buttons share this handler. The sender decides the direction of the logarithmic
        ' step applied to each bound.
        Dim up As Boolean = sender Is ToolStripButtonLimitUp
        Try
            Dim mult As Double = BVStrMath.DecodeMultiplos(ToolStripComboBox3DLimits.Text)
            If Not BVStrMath.Error Then
                Dim r2 As RangeF
                r2.Max = CType(BVMathFunctions.ChangeValueLog(mult, up), Single)
                r2.Min = CType(BVMathFunctions.ChangeValueLog(-mult, up), Single)
                intD3DManager.AnalisysArea = New Areaf(r2, r2)
                ' The text is rewritten with the new bounds, so the next click steps from
                ' them.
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
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Public Shared Function Main() As Integer

        ' With DirectX, the framework's main loop drives the window and supplies the exit
        ' code, and Using disposes the framework afterwards. Without it, Application.Run is
        ' used and the result is always 0.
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
        ' One About form is created and reused.
        If frmAbout Is Nothing Then
            frmAbout = New SecundaryForms.FrmAbout
        End If
        frmAbout.Show()
    End Sub

    Public Sub OnFullScreenClose(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles intFormFullScreen.FormClosing
        ' Adding the control to the tab page takes it out of the full-screen form, since a
        ' control has only one parent.
        TabPage3DGraph.Controls.Add(FullD3DControl1)
    End Sub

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
        ' Moves the 3D control out of its tab page into the full-screen form. Closing that
        ' form puts it back.
        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen()
    End Sub

End Class
