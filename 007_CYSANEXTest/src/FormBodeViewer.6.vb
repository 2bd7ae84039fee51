Imports CYSANEX.controls
Imports CYSANEX.math
Imports CYSANEX.Graphics
Imports CYSANEX.apps
Imports GraphicsUtilities
Imports GraphicsObjects
Imports MidRange
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports CYSANEX.t1d
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports CYSANEX.Utilities
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Graphics
Imports CYSANEX.TopLevel.Laplace

Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form

#Region "Var Definition"
    ''' <summary>
    ''' Two sets of render controls. SplitGraph points intVisorM and intVisorP at VisorCtlMod1
    ''' and VisorCtlPH1 in tab mode, and at VisorCtlMod2 and VisorCtlPH2 in split mode.
    ''' </summary>
    Private VisorCtlPH1 As VisorCtl
    Private VisorCtlMod2 As VisorCtl
    Private VisorCtlPH2 As VisorCtl

#End Region

#Region "Check menus for Testing"
#Region "Testing code for amplifiers"
#Region "Testing for new objects"
    ''' <summary>
    ''' Builds gain DCGain with real singularities at -F1 and -f2, using the flag False, and
    ''' stores the result in LapFn as well as returning it.
    ''' </summary>
    Private Function CreateLaplaceAmplifier(ByVal DCGain As Single, ByVal F1 As Single, ByVal f2 As Single) As LaplaceFunction
        SetXRanges(10000000, 1)
        LapFn = CreateLaplaceFunction("A", DCGain)
        With LapFn
            Call CreateSing(-F1, 0, False, LapFn)
            Call CreateSing(-f2, 0, False, LapFn)
            Call AddFn2Graph(LapFn)
        End With
        With AddFn2Graph(LapFn)
            .Show = EGraphShowOne.Fase
        End With
        Return LapFn
    End Function

    Private Sub ToolStripMenuItemAmplifierWith3Poles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAmplifierWith3Poles.Click
        ' dontRun is held True while the example is built. It is cleared only right before the
        ' single RefreshAll at the end.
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
        ' Fn now holds the feedback function B, not A. The ParamToolBar.Add(Fn) at the end
        ' therefore puts the control on B. At DC the loop gain is A*B = 100000 * 0.01 = 1000.
        Fn = CreateLaplaceFunction("B", 0.01)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        ' LaplaceGlobalFeedBackedObject is read only after GetRootLocus and may be Nothing.
        ' The closed-loop function is added and plotted only when it exists.
        If Not RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject Is Nothing Then
            Call Me.AddFunction(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph = AddFn2Graph(RLToolBar.SelectedRootLocus.LaplaceGlobalFeedBackedObject)
            Grph.Show = EGraphShowOne.Fase
        End If
        AddRootLocus(RLToolBar.SelectedRootLocus)
        intVisor2CP.Add(RLToolBar.SelectedRootLocus)

        ' The control acts on the feedback function B. Its range of 0.000001 to 1 contains the
        ' starting value 0.01.
        With (ParamToolBar.Add(Fn))
            .Alinearity = 2
            .Range = New RangeF(0.000001, 1)
            .Enable = True
        End With

        dontRun = False
        Call Me.RefreshAll()

    End Sub

    Private Sub ToolStripMenuItemUnrealAmplifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUnrealAmplifier.Click
        dontRun = True
        SetXRanges(10000000, 1)
        Call RLToolBar.CreateNewRootLocus()
        Dim Fn As LaplaceFunction
        Dim Grph As GraphOfVisorComplexS
        Fn = CreateLaplaceFunction("A", 100000)
        Call CreateSing(-100, 0, False, Fn)
        Call CreateSing(-1500, 0, False, Fn)
        ' The singularity at +500 is the only one in these examples on the positive side of
        ' the real axis.
        Call CreateSing(500, 0, True, Fn)
        Call CreateSing(-2500, 0, True, Fn)

        RLToolBar.LaplaceDirectObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase
        ' Fn now holds the feedback function B. The ParamToolBar.Add(Fn) at the end therefore
        ' controls B, not A.
        Fn = CreateLaplaceFunction("B", 0.01)

        RLToolBar.LaplaceFeedbackObject = Fn
        Grph = AddFn2Graph(Fn)
        Grph.Show = EGraphShowOne.Fase

        RLToolBar.SelectedRootLocus.FindingArea = intVisor2CP.VisorArea

        Call RLToolBar.GetRootLocus()

        ' GetRootLocus may leave LaplaceGlobalFeedBackedObject as Nothing. It is only added
        ' and plotted when present.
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
    ''' Unlike the three-pole and unreal examples, this one adds no parameter control for the
    ''' feedback gain.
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
        ' The feedback gets a singularity at the origin with the flag False. The integrator
        ' example uses True in the same place.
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

        ' The feedback gets a singularity at the origin. The integrator passes True here and
        ' the derivator passes False. That flag is the only difference between their feedback
        ' functions.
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
    Private Sub ToolStripMenuItemCosineFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCosineFunction.Click
        Call SetXRanges(10, -1)
        Dim Expresion As String
        Expresion = "cos(1,7153*x)"
        Dim Func As TopLevel.Parsing.Function = CreateFunction(Expresion)
        Func.Description = "This represent a simple Cosine function"
        Dim Gr As GraphOfVisorComplexS = AddFn2Graph(Func)
        Gr.Show = GraphicsObjects.EGraphShowOne.Modul
    End Sub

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

    Private Sub ToolStripMenuItemParabolicFunction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemParabolicFunction.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        With AddParameterForControl(Paramt)
            .Enable = True
        End With

        Func = CreateFunction()
        ' The parameter's name is concatenated in rather than written literally. The
        ' expression then always matches whatever name CreateParameter gave it.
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

    Private Sub ToolStripMenuItemVariableWidthPulse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemVariableWidthPulse.Click
        Call SetXRanges(10, -10)
        Dim Func As TopLevel.Parsing.Function
        Dim Grph As GraphOfVisorComplexS
        Dim Paramt As math.Parameter = CreateParameter()
        Paramt.Real = 2
        With AddParameterForControl(Paramt)
            .Enable = True
        End With
        ParamToolBar.Scanner.ScannerProperties.Range = New RangeF(0.1, 4)
        ParamToolBar.Scanner.ScannerProperties.NumberOfPoints = 20

        ' The layout is forced to split mode before the FFT bar is attached. intVisorP then
        ' renders into VisorCtlPH2.
        Call SplitGraph(True)

        Func = CreateFunction()
        ' Dividing z by the parameter scales the pulse width with it. It starts at 2, and the
        ' scanner sweeps it from 0.1 to 4 in 20 points.
        Func.Parts(0).Expresion = "pul(z/" + Paramt.Name + ")"
        Func.Description = "This represent Variable width Pulse function"

        Grph = AddFn2Graph(Func)

        Grph.Show = EGraphShowOne.Modul
        FFTToolBar.Visor = intVisorP
        intVisorP.XRange = New RangeF(-1, 64)

        ' The Dictionary indexer throws KeyNotFoundException when Func has no entry in
        ' htblfnSysC.
        FFTToolBar.Add(htblfnSysC(Func))

    End Sub

#Region "Testing with 2 Orders Systems"
#Region "RLC system"
    ''' <summary>
    ''' With the preset L = 0.001, C = 0.000001 and R = 100, sigma = 1/(2*100*0.000001) = 5000
    ''' and Wo2 = 1/(0.001*0.000001) = 1e9. Since sigma^2 = 2.5e7 is below Wo2, the roots S1 and
    ''' S2 are complex. The two are equal when R = 1/(2*C*sqr(Wo2)), about 15.8. The scanned
    ''' range 0.1 to 1000 crosses that value. With the default values 1/sigma is 0.0002, so the
    ''' 0.002 span covers ten of these decay times.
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
        ' Paramt is reassigned for L, C and R, so only R reaches AddParameterForControl below.
        ' L and C keep the fixed values set here and get no control.
        Paramt = CreateParameter("R")
        Paramt.Real = 100
        Dim FuncSigma, FuncW0, FuncS1, FuncS2, FuncA1 As TopLevel.Parsing.Function
        With AddParameterForControl(Paramt)
            .Enable = True
        End With
        ParamToolBar.Scanner.ScannerProperties.Range = New RangeF(0.1, 1000)
        ParamToolBar.Scanner.ScannerProperties.NumberOfPoints = 40

        Dim Descr As String
        Descr = "RLC Resonant Circuit." + vbCrLf + vbCrLf
        ' Dividing the denominator by R*L*C gives z^2 + z/(R*C) + 1/(L*C). The sigma and Wo2
        ' functions below take their 1/(2*R*C) and 1/(L*C) from this.
        Fn = CreateFunction("R/(R*L*C*z^2+L*z+R)", "RLCinPlain", Descr)
        ' The display mode and the function are set between BeginUpdate and EndUpdate.
        intD3DManager.BeginUpdate()
        intD3DManager.ComplexValueShowed = Math.ComplexTarget.Modul
        Call Me.Show3DSelectedFunction(Fn)
        intD3DManager.EndUpdate()

        Descr = ""
        FuncSigma = CreateFunction("1/(2*R*C)", "sigma", Descr)
        FuncW0 = CreateFunction("1/(L*C)", "Wo2", "")
        ' The term under sqr names "sigma" literally but names Wo2 through FuncW0.Name. The
        ' name given at the sigma function must stay "sigma" for these two expressions to
        ' resolve.
        FuncS1 = CreateFunction("-" + FuncSigma.Name + "+sqr(sigma^2-" + FuncW0.Name + ")", "S1", "")
        FuncS2 = CreateFunction("-" + FuncSigma.Name + "-sqr(sigma^2-" + FuncW0.Name + ")", "S2", "")

        FuncA1 = CreateFunction("1/(L*C*" + FuncS1.Name + "*" + FuncS2.Name + ")", "A", "")
        Func3 = CreateFunction("1/(L*C*" + FuncS1.Name + "*(" + FuncS1.Name + "-" + FuncS2.Name + "))", "B", "")
        Func4 = CreateFunction("1/(L*C*" + FuncS2.Name + "*(" + FuncS2.Name + "-" + FuncS1.Name + "))", "D", "")

        FuncExp = CreateFunction(FuncA1.Name + "+" + Func3.Name + "*e^(-" + FuncS1.Name + "*z)+" + Func4.Name + "*e^(" + FuncS2.Name + "*z)", "Vt", "")

        Grph = AddFn2Graph(FuncExp)
        Grph.Show = EGraphShowOne.Modul

    End Sub
#End Region
#End Region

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
        intD3DManager.ComplexValueShowed = Math.ComplexTarget.Modul
        Call Me.Show3DSelectedFunction(Func)
    End Sub


#End Region
#End Region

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
    ''' Sets the button state and then applies it. The overload without arguments only reapplies
    ''' whatever the button currently shows.
    ''' </summary>
    Public Sub SplitGraph(ByVal Split As Boolean)
        Me.ToolStripButtonSplitGraph.Checked = Split
        Call SplitGraph()
    End Sub

    ''' <summary>
    ''' The layout follows ToolStripButtonSplitGraph.Checked alone. Unchecked moves TabPageCP
    ''' into TabControlViewer and adds the phase page as a tab. Checked shows the split
    ''' container and moves TabPageCP back to TabControlMain.
    ''' </summary>
    Public Sub SplitGraph()
        If Not ToolStripButtonSplitGraph.Checked Then
            Me.SplitContainerViewerSplit.Hide()
            ChangeTabPosition(TabControlMain, TabControlViewer, TabPageCP)
            AddTabPage(TabControlViewer, TabPagePhase)
            intVisorM.RenderControl = VisorCtlMod1
            intVisorP.RenderControl = VisorCtlPH1
            ' New Bitmap(Type, String) loads an embedded resource scoped to the type's
            ' namespace. It throws ArgumentException if "Tabs.bmp" is not embedded there.
            ToolStripButtonSplitGraph.Image = New Bitmap(Me.GetType, "Tabs.bmp")
            ToolStripButtonSplitGraph.ToolTipText = "Change to Tab mode - Separated Graphs"
        Else
            Me.SplitContainerViewerSplit.Show()
            ChangeTabPosition(TabControlViewer, TabControlMain, TabPageCP)
            RemoveTabPage(TabControlViewer, TabPagePhase)
            intVisorM.RenderControl = VisorCtlMod2
            intVisorP.RenderControl = VisorCtlPH2
            ' Loaded as an embedded resource like "Tabs.bmp", and it throws the same way if
            ' "Tiled.bmp" is missing.
            ToolStripButtonSplitGraph.Image = New Bitmap(Me.GetType, "Tiled.bmp")
            ToolStripButtonSplitGraph.ToolTipText = "Change to Mixed mode - Multi Graphs"
        End If
    End Sub

#Region "PROPERTIES"

#End Region

End Class
