Imports System.ComponentModel
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.Math
Imports garviTor
Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The direct and feedback functions are always given a node; the global feedbacked function
    ''' only when it exists.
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
    Private Sub AddSing(ByVal Sing As Singularity, ByVal LapFn As LaplaceFunction)
        ' The Laplace function must already have a tree node; otherwise Stop breaks into the
        ' debugger and nothing is added.
        If Not htblObjNode.ContainsKey(LapFn) Then Stop : Exit Sub
        Dim nd As TreeNode = htblObjNode.Item(LapFn)
        If Sing.SingularitieType = SingType.Cero Then
            If Sing.IsConjugated Then
                AddSubNode(nd, Sing.Conjugate, Sing.Conjugate.Name, ImageIndexes.ConjugatedSingularityCero)
                ' Singularity icons in the list view use the tree image index less 2.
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

        ' The new singularity becomes the current selection and is shown in the property grid.
        selectedObj = Sing
        PropertyGrid1.SelectedObject = Sing
    End Sub

    Private Sub AddFunction(ByVal Fn As FunctionBase)
        ' CreateFunction registers a function with FunctionManager before calling here, so a
        ' managed function still needs its node; only a parseable [Function] that already has a
        ' node returns early.
        If FunctionManager.Contains(Fn) Then
            If TypeOf Fn Is [Function] AndAlso htblObjNode.ContainsKey(Fn) Then
                Exit Sub
            End If
        Else
            FunctionManager.Add(Fn)
        End If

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

        ' This selects the form's Fn field, not the argument; the demos set dontRun so building
        ' several functions does not change the selection each time.
        If Not dontRun Then selectedObj = Me.Fn
    End Sub

    Private Function CreateFunction(ByVal Expresion As String, ByVal Name As String, ByVal Description As String) As [Function]
        ' Assigning the form's Fn field makes the new function the current one; the feedback demo
        ' reads Me.Fn.Name afterwards and relies on this.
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
        Return CreateFunction("sin(x)")
    End Function

    Private Function CreateLaplaceFunction(ByVal BaseName As String, ByVal KReal As Single) As CYSANEX.TopLevel.Parsing.FunctionBase
        Dim Lap As CYSANEX.TopLevel.Laplace.LaplaceFunction
        ' A missing or empty base name uses the parameterless constructor.
        If BaseName Is Nothing OrElse BaseName = "" Then
            Lap = New LaplaceFunction()
        Else
            Lap = New LaplaceFunction(BaseName)
        End If
        ' The demos pass the gain here, e.g. 100000 for "A" and 0.01 for "B".
        Lap.Real = KReal
        AddFunction(Lap)
        Return Lap
    End Function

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

    Private Function CreateSing(ByVal Real As Single, ByVal Imag As Single, ByVal Cero As Boolean, ByVal LapFn As LaplaceFunction) As Singularity
        ' Without a target Laplace function, Stop breaks into the debugger and the caller gets
        ' Nothing.
        If LapFn Is Nothing Then
            Stop : Return Nothing
        End If
        Dim Sing As Singularity = New GraphicsSingularity(Real, Imag)

        If Cero Then Sing.SingularitieType = SingType.Cero Else Sing.SingularitieType = SingType.Polo
        LapFn.Add(Sing)
        AddSing(Sing, LapFn)
        Return Sing
    End Function

    Private Function CreateConjugatedSings(ByVal Real As Single, ByVal Imag As Single, ByVal Cero As Boolean, ByVal LapFn As LaplaceFunction) As Singularity
        If LapFn Is Nothing Then
            Stop : Return Nothing
        End If
        Dim Sing As Singularity = New GraphicsSingularity(Real, Imag)


        If Cero Then Sing.SingularitieType = SingType.Cero Else Sing.SingularitieType = SingType.Polo
        Dim SingConj As New GraphicsSingularity
        SingConj.Conjugate = Sing
        'Agregamos el par cero conjugado
        LapFn.Add(Sing)
        AddSing(Sing, LapFn)
        Return Sing
    End Function

    ''' <summary>
    ''' The graph is removed from whichever visor holds it, then disposed.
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
    End Sub

    Private Sub RemoveFunction()
        If Fn Is Nothing Then Exit Sub 'No hay nada para borrar
        RemoveFunction(Fn)
    End Sub

    Private Sub RemoveFunction(ByVal Fn As FunctionBase)
        ' The main graph table is searched first, then the phase table; a function in neither
        ' breaks into the debugger and nothing is removed.
        If htblfnGoV.ContainsKey(Fn) Then
            Dim Gov As GraphicsObjects.GraphOfVisorSimple = htblfnGoV.Item(Fn)
            htblfnGoV.Remove(Fn)
            RemoveFunction(Fn, Gov)
        ElseIf htblfnGoVP.ContainsKey(Fn) Then
            Dim Gov As GraphicsObjects.GraphOfVisorSimple = htblfnGoVP.Item(Fn)
            htblfnGoVP.Remove(Fn)
            RemoveFunction(Fn, Gov)
        Else
            Stop
            Exit Sub
        End If
    End Sub

    Private Sub RemoveFunction(ByVal Fn As FunctionBase, ByVal Gov As GraphicsObjects.GraphOfVisorSimple)
        ' Answering No leaves the graph, the control system and the tree node in place.
        If MsgBox("Are you sure to remove selected Function :" & Fn.Name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub 'No Nos hemos arrepentido
        End If

        'Removemos el grafico
        RemoveGraph(Gov)

        'Removemos el sistema de control
        If htblfnSysC.ContainsKey(Fn) Then
            htblfnSysC.Remove(Fn)
        End If

        'Removemos el nodo
        If Not htblObjNode.ContainsKey(Fn) Then Stop 'hay algo mal
        Dim nd As TreeNode = htblObjNode.Item(Fn)
        ' The node is moved to the recycle bin, not deleted; TreeViewItems_AfterSelect leaves out
        ' functions whose node sits under tnRecycleBin.
        MoveNode(tnRecycleBin, nd)
    End Sub

    Private Sub RemoveLaplaceFunction()
        If LapFn Is Nothing Then Exit Sub 'No hay nada para borrar
        RemoveFunction(LapFn)
    End Sub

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

    Public Sub ClearSings()
        If LapFn Is Nothing Then Exit Sub 'No hay nada para borrar
        'Removemos todos los Sings
        For Each Sing As Singularity In LapFn.Singularities
            LapFn.Remove(Sing)

            'Removemos el nodo
            Dim nd As TreeNode = htblObjNode.Item(Sing)
            MoveNode(tnRecycleBin, nd)
        Next
    End Sub
#End Region

    Public Sub ChangeTabPosition(ByVal OldTabCtrl As TabControl, ByVal NewTabCtrl As TabControl, ByVal TabPg As TabPage)
        ' A tab page can belong to one TabControl only, so it is taken out of the old one before
        ' being added to the new one; both steps do nothing when already done.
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
        ' Rnd is in [0, 1) and CInt rounds, so the real part is a whole number from -100 to 0 with
        ' no imaginary part, e.g. Rnd 0.374 gives -37.
        CreateSing(-CInt(Rnd() * 100), 0, False, LapFn)
    End Sub

    Private Sub AddCeroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCeroToolStripMenuItem.Click
        CreateSing(-CInt(Rnd() * 100), 0, True, LapFn)
    End Sub

    Private Sub AddConjugatedPolesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConjugatedPolesToolStripMenuItem.Click
        ' Real part from -100 to 0 and imaginary part from 0 to 100, both whole numbers.
        CreateConjugatedSings(-CInt(Rnd() * 100), CInt(Rnd() * 100), False, LapFn)
    End Sub

    Private Sub AddConjugatedCerosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConjugatedCerosToolStripMenuItem.Click
        CreateConjugatedSings(-CInt(Rnd() * 100), CInt(Rnd() * 100), True, LapFn)
    End Sub

    Private Sub AddLaplaceFuncionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddLaplaceFuncion.Click
        ' An empty name lets the parameterless constructor pick the name; the gain starts at 100.
        CreateLaplaceFunction("", 100)
    End Sub

    Private Sub AddFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFunction.Click
        CreateFunction()
    End Sub

    Private Sub ToolStripMenuItemRemoveFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRemoveFunction.Click
        RemoveFunction()
    End Sub

    Private Sub ToolStripMenuItemAddFn2Graph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFn2Graph.Click
        If TypeOf selectedObj Is CYSANEX.TopLevel.Parsing.FunctionBase Then
            AddFn2Graph(CType(selectedObj, CYSANEX.TopLevel.Parsing.FunctionBase))
        End If
    End Sub

    Private Sub AddFunctionToPhaseGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddFunctionToPhaseGraph.Click
        ' A selected parseable function takes priority over a selected Laplace function.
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

    Private Sub AddSelectedSingToFunctionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddSelectedSingToFunction.Click
        If LapFn Is Nothing Then Exit Sub
        If SelectedSing Is Nothing Then Exit Sub
        ' Only a singularity not yet in the function is added; its node is then placed under the
        ' function's node.
        If Not LapFn.Contains(SelectedSing) Then
            LapFn.Add(SelectedSing)
            Dim nd As TreeNode = htblObjNode.Item(SelectedSing)
            nd.Remove()
            Dim ndFn As TreeNode = htblObjNode.Item(LapFn)
            MoveNode(ndFn, nd)
        End If
    End Sub

    Private Sub ToolStripMenuItemRemoveGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveGraphToolStripMenuItem.Click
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

    Private Sub TreeViewItems_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewItems.AfterSelect
        ListViewSubItems.Clear()
        ' Group nodes have no object in htblNodeObj; for the parseable group the list is filled
        ' with every function that is not in the recycle bin.
        If Not htblNodeObj.ContainsKey(e.Node) Then   'intentamos ver si e.Node es un parentnode
            PropertyGrid1.SelectedObject = Nothing
            If e.Node Is tnParseableFn Then
                Dim key As Object
                Dim itm As ListViewItem
                For Each key In htblObjNode.Keys  'LLenamos la lista con las funciones parseables
                    If TypeOf key Is CYSANEX.TopLevel.Parsing.FunctionBase Then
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

    Private Sub ListViewSubItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewSubItems.SelectedIndexChanged
        If ListViewSubItems.SelectedItems.Count = 0 Then Exit Sub 'Se presiona sobre un blanco
        ' Every list item is expected to map to an object in htblListItmObj; otherwise Stop breaks
        ' into the debugger.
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
        ' Visibility follows the button's Checked state instead of toggling.
        CursorToolBar.Visible = ToolStripButtonShowCursorToolBar.Checked
    End Sub

#End Region

    Private Sub CreateParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCreateParameter.Click
        Dim Param As Parameter = CreateParameter()
        ' A new parameter starts at 1.
        Param.Real = 1
        selectedObj = Param
        PropertyGrid1.SelectedObject = Param
    End Sub

    Private Sub ToolStripComboBoxMainOptions_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToolStripComboBoxMainOptions.DropDownClosed
        ' DropDownClosed fires even when the choice did not change; PreviousOption avoids asking
        ' again.
        If ToolStripComboBoxMainOptions.SelectedIndex = PreviousOption Then Return
        If ToolStripComboBoxMainOptions.SelectedIndex = 0 Then
            If MsgBox("Do you wish to set Linear Scales?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                LinearSettings()
            Else
                ' Declining switches the combo back to the other of the two options.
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

    Private Sub ToolStripMenuItem_ClickOpenLoopAmplifier(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOpenLoopAmplifier.Click
        ' The x range uses 10,000,000 and 1, which spans both poles at 1000 and 100000.
        SetXRanges(10000000, 1)
        Dim func As [Function] = CreateFunction()
        If FunctionManager.Contains("A") Then
            func.Name = "A"
        Else
            func.Name = "A" + ParameterBase.Count.ToString
        End If
        func.Name = "A"
        ' At z = 0 this gives the DC gain of 100000; each factor adds one pole, at 1000 and
        ' 100000.
        func.Parts(0).Expresion = "100000/((1+z/1000)*(1+z/100000))"
        func.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        Dim gov2 As GraphicsObjects.GraphOfVisorComplexS = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm
    End Sub

    Private Sub ToolStripMenuItem_ClickAmplifierWithFeedBack(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAmplifierWithFeedBack.Click
        ' dontRun stays set while the demo is built, so RefreshAll runs once at the end.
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
        Param.Name = "p" & ParameterBase.Count.ToString
        ' With A's DC gain of 100000 and B = 0.1, D = 1 + 10000 = 10001 and Af is about 9.999,
        ' close to 1/0.1.
        Param.Real = 0.1
        func = CreateFunction()
        func.Name = "B"
        ' B's expression is just the parameter name, so tuning the parameter changes B.
        func.Parts(0).Expresion = Param.Name
        func.Description = "Feedback transference"
        gov2 = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        ' Me.Fn was set to B by the last CreateFunction call, so name2 is "B".
        name2 = Me.Fn.Name

        'Calculamos la diferencia de retorno
        func = CreateFunction()
        func.Name = "D"
        ' Gives "1+A*B".
        func.Parts(0).Expresion = "1+" & name1 & "*" & name2
        func.Description = "Return Difference"
        name3 = func.Name


        func = CreateFunction()
        func.Name = "Af"
        ' Gives "A/D".
        func.Parts(0).Expresion = name1 & "/" & name3
        func.Description = "Amplifier with feedback transference"
        gov2 = CType(AddFn2Graph(func), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        Dim RMod As MidRange.ScanResponseModifier = AddParameterForControl(Param)
        ' The parameter is swept logarithmically from 0.0001 to 1, four decades; at 0.0001 the DC
        ' loop gain is 10 and Af is 100000/11, about 9091.
        RMod.Range = New CYSANEX.Math.RangeF(0.0001, 1)
        RMod.Alinearity = MidRange.ScanResponseModifier.Alinearities.Logarithmic
        dontRun = False
        RefreshAll()
    End Sub

    Private Sub ToolStripMenuItem1OpenLoopAmplifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1OpenLoopAmplifier.Click
        dontRun = True
        ' Per its description, this is a DC gain of 100000 with poles at 1000 and 100000.
        Dim LapFn As LaplaceFunction = CreateLaplaceAmplifier(100000, 1000, 100000)
        LapFn.Description = "Open loop Amplifier transference." & vbCrLf & _
                            "In this Demo the amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 1KHz, and Second at 100KHz"
        RefreshAll()
        dontRun = False
    End Sub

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
        ' Poles on the negative real axis at 1000 and 100000, matching the description.
        CreateSing(-1000, 0, False, LapFn)
        CreateSing(-100000, 0, False, LapFn)
        RLToolBar.LaplaceDirectObject = LapFn
        ' name1 becomes "1+A*B" once the feedback function's name is appended.
        name1 = "1+" & LapFn.Name & "*"
        gov2 = CType(AddFn2Graph(LapFn), GraphicsObjects.GraphOfVisorComplexS)
        gov2.Show = GraphicsObjects.EGraphShowOne.ReIm

        ' DC loop gain is 100000 * 0.01 = 1000, so Af is about 100000/1001, near 99.9.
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

        ' The root locus searches over the area shown in the complex plane visor; this requires a
        ' selected root locus after the direct and feedback objects were assigned.
        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea()

        dontRun = False


        RefreshAll()
    End Sub

    Private Sub ToolStripMenuItem1LM741_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1LM741.Click
        dontRun = True
        ' Per its description: DC gain 100000, poles at 10 and 5,000,000.
        Dim LapFn As LaplaceFunction = CreateLaplaceAmplifier(100000, 10, 5000000.0F)
        LapFn.Description = "Open loop LM741 Operational Amplifier transference." & vbCrLf & _
                            "This amplifier have a DC gain of 100.000, and two poles:" & vbCrLf & _
                            "First at 10Hz, and Second at 5MHzIn this case a Laplace Function was used"
        dontRun = False
        RefreshAll()
    End Sub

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
        ' DC gain 100000 with poles at 10 and 5,000,000.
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

End Class
