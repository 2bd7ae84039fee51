' Builds a toolbar band that shows FFT spectrum views of parsed functions and turns a spectrum
' back into a time-domain expression. Each system passed to Add gets an FFTGraphContainer on the
' main visor, stored under its function. The drop-down's check items choose which spectrum
' components that container shows, and Remove takes its curves back off the visor.
' SelectedFunction and SelectedSystem enable the buttons. AnalizeSpectrum needs a selected
' function, a selected system that was already added, and a TimeVisor; it sums the harmonics into
' one expression, plots it once on the time visor while raising FunctionCreated, and on later
' calls rewrites that same function.
Imports GraphicsObjects
Imports garviTor

Public Class FFTToolStripBar
    Inherits ToolStripUtilitiesBase

    ''' <summary>
    ''' Maps each system's Function to the container that draws its spectrum; Add skips a function
    ''' already present, so there is at most one container per function.
    ''' </summary>
    Protected htblIn As Dictionary(Of CYSANEX.TopLevel.Parsing.FunctionBase, FFTGraphContainer)
    ''' <summary>
    ''' Currently selected system, set through SelectedSystem and also by Add; AnalizeSpectrum and
    ''' SelectOption look up the container by this system's Function.
    ''' </summary>
    Protected intSys As MidRange.BasicSystemCalc
    ''' <summary>
    ''' Time-domain sum shown on the time visor; it stays Nothing until the first AnalizeSpectrum
    ''' creates it, and every later call reuses it.
    ''' </summary>
    Protected intSumSysCalc As MidRange.BasicSystemCalc
    Protected TlBarBtnAdd As ToolStripDropDownButton
    Protected WithEvents TlBarBtnRemove As ToolStripButton
    Protected WithEvents TlBarBtnTimeAnalize As ToolStripButton
    ''' <summary>
    ''' Holds the selected function and the ArmonicCount that bounds the harmonic loop in
    ''' AnalizeSpectrum.
    ''' </summary>
    Protected intSpectrum As CYSANEX.TopLevel.Parsing.SpectrumContainer
    Protected intTimeVisor As Visor2DGoV
    ''' <summary>
    ''' Check items are declared WithEvents so SelectOption handles their Click; their checked
    ''' states become the container's Show flags.
    ''' </summary>
    Protected WithEvents MnuItmMod As ToolStripMenuItem
    Protected WithEvents MnuItmSin As ToolStripMenuItem
    Protected WithEvents MnuItmCos As ToolStripMenuItem
    Protected WithEvents MnuItmExp As ToolStripMenuItem

    ''' <summary>
    ''' Raised through OnFunctionAdded only when AnalizeSpectrum creates the time-domain function,
    ''' not when it later rewrites it.
    ''' </summary>
    Public Event FunctionCreated(ByVal sender As Object, ByVal e As CYSANEX.TopLevel.Parsing.CollectionChangedEventArgs)

    Public Sub New(ByVal Visor2D As IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)
        htblIn = New Dictionary(Of CYSANEX.TopLevel.Parsing.FunctionBase, FFTGraphContainer)
        intSpectrum = New CYSANEX.TopLevel.Parsing.SpectrumContainer
        InitializeToolBar()
    End Sub

    Protected Overridable Sub InitializeToolBar()
        ' Both icons are embedded resources located relative to this type; index 0 is the add icon
        ' and index 1 the remove icon, which the time-analysis button also uses.
        ImgLst = New ImageList
        ImgLst.ImageSize = New Drawing.Size(32, 32)
        ImgLst.Images.Add(New Icon(Me.GetType(), "FFTAdd.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType(), "FFTRemove.ico"))

        Band = New ToolStrip()
        Band.ImageList = ImgLst
        Band.Name = "FFTBand"

        'Add drop  down
        MnuItmMod = New ToolStripMenuItem("Module")
        MnuItmMod.CheckOnClick = True

        MnuItmSin = New ToolStripMenuItem("Sine")
        MnuItmSin.CheckOnClick = True

        MnuItmCos = New ToolStripMenuItem("Cosine")
        MnuItmCos.CheckOnClick = True

        MnuItmExp = New ToolStripMenuItem("Exponential")
        MnuItmExp.CheckOnClick = True

        TlBarBtnAdd = New ToolStripDropDownButton
        TlBarBtnAdd.ImageIndex = 0
        TlBarBtnAdd.ToolTipText = "FFT Toolbar - Add Function and Show Graph"
        TlBarBtnAdd.Name = "AddFunction"
        TlBarBtnAdd.ToolTipText = "Add selected Function for FFT analisys"
        ' All three buttons start disabled and are enabled only by the SelectedFunction and
        ' SelectedSystem setters.
        TlBarBtnAdd.Enabled = False

        ' Items appear in the order Module, Cosine, Sine, Exponential; CheckOnClick toggles an
        ' item's check before its Click reaches SelectOption.
        TlBarBtnAdd.DropDownItems.Add(MnuItmMod)
        TlBarBtnAdd.DropDownItems.Add(MnuItmCos)
        TlBarBtnAdd.DropDownItems.Add(MnuItmSin)
        TlBarBtnAdd.DropDownItems.Add(MnuItmExp)
        Band.Items.Add(TlBarBtnAdd)
        'remove ####################
        TlBarBtnRemove = New ToolStripButton
        TlBarBtnRemove.ImageIndex = 1
        TlBarBtnRemove.ToolTipText = "Remove selected Function from FFT analisys"
        TlBarBtnRemove.Enabled = False
        Band.Items.Add(TlBarBtnRemove)

        TlBarBtnTimeAnalize = New ToolStripButton
        TlBarBtnTimeAnalize.ImageIndex = 1
        TlBarBtnTimeAnalize.ToolTipText = "Analize selected Function from FFT analisys - Show armonics y Time Domain"
        TlBarBtnTimeAnalize.Enabled = False
        Band.Items.Add(TlBarBtnTimeAnalize)

        TlBar.TopToolStripPanel.Controls.Add(Band)
    End Sub

    Public Property TimeVisor() As Visor2DGoV
        Get
            Return intTimeVisor
        End Get
        Set(ByVal Value As Visor2DGoV)
            intTimeVisor = Value
        End Set
    End Property

    Public Property SelectedFunction() As CYSANEX.TopLevel.Parsing.FunctionBase
        Get
            Return intSpectrum.SelectedFunction
        End Get
        Set(ByVal Value As CYSANEX.TopLevel.Parsing.FunctionBase)
            ' Assigning the same instance again changes nothing. A Nothing value disables Add,
            ' Remove and time analysis together.
            If intSpectrum.SelectedFunction Is Value Then Exit Property
            intSpectrum.SelectedFunction = Value
            TlBarBtnAdd.Enabled = (Value Is Nothing) = False
            TlBarBtnRemove.Enabled = (Value Is Nothing) = False
            TlBarBtnTimeAnalize.Enabled = (Value Is Nothing) = False
        End Set
    End Property

    Public ReadOnly Property FFTSpectrum() As CYSANEX.TopLevel.Parsing.SpectrumContainer
        Get
            Return intSpectrum
        End Get
    End Property

    Public Property SelectedSystem() As MidRange.BasicSystemCalc
        Get
            Return intSys
        End Get
        Set(ByVal Value As MidRange.BasicSystemCalc)
            ' Only the Add button follows the system; Remove and time analysis follow
            ' SelectedFunction.
            If intSys Is Value Then Exit Property
            intSys = Value
            TlBarBtnAdd.Enabled = (intSys Is Nothing) = False
        End Set
    End Property

    Public ReadOnly Property Items() As System.Collections.Generic.ICollection(Of FFTGraphContainer)
        Get
            ' Returns the dictionary's live value collection, so later Add, Remove or Clear calls
            ' show through it.
            Return htblIn.Values
        End Get
    End Property

    Public Sub Add(ByVal SysCalc As MidRange.BasicSystemCalc)
        Dim FFTc As FFTGraphContainer

        If intVisor2D Is Nothing Then Stop

        ' A function already held makes the method return at once, leaving the selection and
        ' checks unchanged.
        If htblIn.ContainsKey(SysCalc.Function) Then
            Exit Sub
        End If

        ' Makes this system the one SelectOption and AnalizeSpectrum act on. The CType below
        ' throws if the main visor is not a VisorXYAdvanced.
        SelectedSystem = SysCalc
        'Add Visor ... Some type casting is needed here
        FFTc = New FFTGraphContainer(CType(intVisor2D, VisorXYAdvanced), SysCalc)
        htblIn.Add(SysCalc.Function, FFTc)
        ' Setting Checked in code raises no Click, so SelectOption does not run here; the line
        ' only marks Module as the checked option.
        MnuItmMod.Checked = True
    End Sub

    Protected Sub Add()
        ' Without a selected system or main visor the method does nothing, so Add(SysCalc) is
        ' never reached with a Nothing system.
        If intSys Is Nothing OrElse intVisor2D Is Nothing Then
            Exit Sub
        End If

        Add(intSys)
    End Sub

    Public Function Contains(ByVal fn As CYSANEX.TopLevel.Parsing.FunctionBase) As Boolean
        Return htblIn.ContainsKey(fn)
    End Function

    Public Function Remove() As Boolean
        ' Removes by SelectedFunction, which can differ from the selected system's function.
        If intSpectrum.SelectedFunction Is Nothing Then
            Return False
        Else
            Return Remove(intSpectrum.SelectedFunction)
        End If
    End Function

    ''' <summary>
    ''' Returns False when fn is not held. Its spectrum curves leave the visor with it.
    ''' </summary>
    Public Function Remove(ByVal fn As CYSANEX.TopLevel.Parsing.FunctionBase) As Boolean
        Dim FFTc As FFTGraphContainer = Nothing
        ' Nothing entries in Graphics are skipped. TryGetValue throws on a Nothing fn, so callers
        ' must pass a value.
        If htblIn.TryGetValue(fn, FFTc) Then
            For Each gov As GraphOfVisorComplexS In FFTc.Graphics
                If gov IsNot Nothing Then FFTc.Visor.Remove(gov)
            Next
        End If
        Return htblIn.Remove(fn)
    End Function

    Public Sub Clear()
        ' Unlike Remove, this only empties the dictionary; curves already placed on the visor are
        ' left as they are.
        htblIn.Clear()
    End Sub

    Public Function AnalizeSpectrum() As CYSANEX.TopLevel.Parsing.FunctionBase
        Dim FFTc As FFTGraphContainer
        Dim intSysCalc As MidRange.ParallelSystemCalc()
        Dim lowIndex As Integer
        Dim bUseModule As Boolean
        Dim SingleSin, SingleCos, SingleAngle As Single
        Dim eString As String
        Dim str, eStringAux As String
        Dim dx As Single
        Dim lastObj As CYSANEX.TopLevel.Parsing.Function
        Dim lastRange As CYSANEX.Math.RangeF
        Dim intValue As CYSANEX.Math.PointC
        Dim i, imax As Integer
        Dim args() As String


        If intSpectrum.SelectedFunction Is Nothing Then
            MessageManager.Send(Me, New MessageEventArgs("Must select a function First", MessageEventArgs.EMessageType.Information))
            Return Nothing
        End If
        If intSys Is Nothing Then Return Nothing
        If intTimeVisor Is Nothing Then Return Nothing
        ' The lookup is keyed on the selected system's function, not on SelectedFunction.
        If Not htblIn.ContainsKey(intSys.Function) Then
            MessageManager.Send(Me, New MessageEventArgs("Must add the function for FFT analisys First", MessageEventArgs.EMessageType.Information))
            Return Nothing
        End If

        FFTc = htblIn(intSys.Function)
        ' Here system 0 gives the constant term, system 1 the sine coefficients in its imaginary
        ' parts, and system 2 the cosine coefficients in its real parts.
        intSysCalc = FFTc.FFTSystems

        'Especificar Valores cada X
        dx = Math.PI * 2 / intTimeVisor.XRange.dx

        intSpectrum.Begin()

        '(valor)* sin (1*dx*z) + (valor)* sin (2*dx*z) + bla bla bla
        'cada valor en el tiempo
        'Leo solo la primer posicion transformada
        intValue = intSysCalc(0).Data(0)
        ' The magnitude of the first point becomes the constant term.
        SingleSin = CSng(intValue.Module)
        eString = CStr(SingleSin)
        'El primero salta 0*dx*z que vale 0 y no hay que sumarlo
        eStringAux = CStr(SingleSin)

        'Leo del 1 al n-1
        For i = 1 To intSpectrum.ArmonicCount - 1

            ' The type check uses the system index left from the previous pass, which is 0 on the
            ' first pass; anything other than a PointC ends the analysis with Nothing.
            If TypeOf intSysCalc(lowIndex).Data(i) Is CYSANEX.Math.PointC Then
                'Leo la primer componente
                If bUseModule Then
                    'Leo solo el primer componente (Seno)
                    lowIndex = 0
                    intValue = intSysCalc(lowIndex).Data(i)
                    SingleSin = CSng(intValue.Module)
                    'Leo el angulo del componente complejo
                    lowIndex = 1
                    intValue = intSysCalc(lowIndex).Data(i)
                    SingleAngle = CSng(intValue.Angle)
                Else
                    'Leo las dos coordenadas coseno y seno
                    'Leo solo el primer componente (Seno)
                    lowIndex = 1
                    intValue = intSysCalc(lowIndex).Data(i)
                    SingleSin = CSng(intValue.Imaginary)
                    lowIndex = 2
                    intValue = intSysCalc(lowIndex).Data(i)
                    SingleCos = CSng(intValue.Real)
                End If

            Else
                Stop
                Return Nothing
            End If

            'Si es positivo hay que separar con un +
            If SingleSin >= 0 Then eStringAux &= "+"

            If bUseModule Then
                str = SingleSin.ToString & "*sin(" & i & "*" & dx.ToString & "*z"
            Else
                str = SingleSin.ToString & "*sin(" & i & "*" & dx.ToString & "*z)"
                eStringAux &= str

                'Separo por Seno y coseno
                If SingleCos >= 0 Then eStringAux &= "+"
                str = SingleCos.ToString & "*cos(" & i & "*" & dx.ToString & "*z)"
            End If

            eStringAux &= str
        Next

        ' The assembled expression is posted as an information message before it is plotted.
        MessageManager.Send(Me, New MessageEventArgs(eStringAux, MessageEventArgs.EMessageType.Information))

        'Creo un objeto serie de tiempo, con el strin

        If intSumSysCalc Is Nothing Then
            ' First call: the expression is registered with FunctionManager, and the returned
            ' function backs the single time-domain curve kept for later calls.
            lastObj = CYSANEX.TopLevel.Parsing.FunctionManager.Add(eStringAux)
            ' Sampled over the time visor's x range, as a function plotted in Linear mode.
            Dim TimeCalc As New CYSANEX.TopLevel.Parsing.AutoSystemCalc(lastObj)
            TimeCalc.VariableIsReal = CYSANEX.Math.VariableMain.Imaginary
            ' The scanner is given the range maximum, then the minimum, then 200 samples.
            TimeCalc.Scanner = New MidRange.AdvancedSingleScanner(intTimeVisor.XRange.Max, intTimeVisor.XRange.Min, 200)
            intSumSysCalc = TimeCalc
            intTimeVisor.Add(intSumSysCalc)
            TimeCalc.Storage()
            OnFunctionAdded(New CYSANEX.TopLevel.Parsing.CollectionChangedEventArgs(lastObj, CYSANEX.TopLevel.Parsing.CollectionChangedEventArgs.OperationTypes.Added))
            Return lastObj
        Else
            'Elimino el elemento 0 y lo reemplazo por la nueva funcion
            CType(intSumSysCalc.Function, CYSANEX.TopLevel.Parsing.Function).Parts(0).Expresion = eStringAux
            CType(intSumSysCalc, CYSANEX.TopLevel.Parsing.AutoSystemCalc).Storage()
            Return intSumSysCalc.Function
        End If

        'Utilizo los puntos transformados ya sea como 
        ' a) Modulo
        ' b) Seno y coseno

    End Function

    ''' <summary>
    ''' The base class's render-control mouse hooks and Redraw are overridden with empty bodies, so
    ''' this bar adds no mouse handling or drawing of its own.
    ''' </summary>
    Protected Overrides Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Protected Overrides Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Protected Overrides Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub SelectOption(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmCos.Click, MnuItmSin.Click, MnuItmExp.Click, MnuItmMod.Click
        Dim FFTc As FFTGraphContainer

        ' Without a selected system or main visor, a click only toggles the item's check.
        If intSys Is Nothing OrElse intVisor2D Is Nothing Then Exit Sub

        ' For a held function the four checks are copied onto the container's Show flags.
        ' Otherwise the system is added first and this click's choice is not applied to the new
        ' container; Add only sets the Module check.
        If htblIn.ContainsKey(intSys.Function) Then
            FFTc = htblIn(intSys.Function)
            FFTc.ShowModule = MnuItmMod.Checked
            FFTc.ShowCosineComponents = MnuItmCos.Checked
            FFTc.ShowSineComponents = MnuItmSin.Checked
            FFTc.ShowExponentialComponents = MnuItmExp.Checked
        Else
            'Agrego la funcion
            Add()
        End If

        ' The main visor is repainted in both cases; the cast requires it to be a VisorBase.
        CType(intVisor2D, VisorBase).Refresh()

    End Sub

    Private Sub TlBarBtnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlBarBtnRemove.Click
        ' The Boolean result is ignored; with no selected function nothing happens.
        Remove()
    End Sub

    Private Sub TlBarBtnTimeAnalize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlBarBtnTimeAnalize.Click
        ' The returned function is discarded; listeners learn of a newly created one through
        ' FunctionCreated.
        AnalizeSpectrum()
    End Sub

    ''' <summary>
    ''' An override that does not call this base method stops FunctionCreated from being raised.
    ''' </summary>
    Protected Overridable Sub OnFunctionAdded(ByVal e As CYSANEX.TopLevel.Parsing.CollectionChangedEventArgs)
        RaiseEvent FunctionCreated(Me, e)
    End Sub

End Class
