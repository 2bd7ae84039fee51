' Keeps up to four frequency-component plots of a calculator's data on a visor, one per FFT output
' format, all fed from one shared pattern transform. The intShow flags record which formats are
' wanted. Showing a format for the first time builds its FFTSystemCalc, adds it to the visor and
' keeps the visor's current graph in Govs. Hiding a format only makes its graph invisible.
' FFTpatron is created with the first component and is the only calculator fed SysCalc.Data in
' Refresh; the first two elements of its result are then passed to every built component. Refresh
' runs after each creation, in the constructor and on data-change events.
Imports garviTor

Imports MidRange
Imports GraphicsObjects

Public Class FFTGraphContainer
    ''' <summary>
    ''' intShow, FFTSysCalcs and Govs each have four slots (0 to 3) and are indexed by the
    ''' EFFTOutputFormat value, so Module, Sines, Cosines and Exponential must each convert to an
    ''' index in that range. A calculator or graph slot stays Nothing until its format is first
    ''' shown.
    ''' </summary>
    Protected intShow(3) As Boolean
    Protected SysCalc As BasicSystemCalc
    Protected intFn As CYSANEX.TopLevel.Parsing.FunctionBase

    Protected FFTSysCalcs(3) As MidRange.FFTSystemCalc
    ''' <summary>
    ''' Set to the Widall format and used as the single source of data for every component in
    ''' Refresh. It stays Nothing until the first component is created.
    ''' </summary>
    Protected FFTpatron As MidRange.FFTSystemCalc
    Protected Govs(3) As GraphOfVisorComplexS
    Protected intVisorFFT As VisorXYAdvanced


    Public Sub New(ByVal Visor As VisorXYAdvanced, ByVal SysC As BasicSystemCalc)
        intFn = SysC.Function
        intVisorFFT = Visor
        SysCalc = SysC
        ' All intShow flags start False, so this call always passes the change check and builds
        ' the module calculator, its graph and the shared pattern calculator. The handler is
        ' attached only afterwards, so this first Refresh runs directly.
        UpdateComponentState(MidRange.FFTSystemCalc.EFFTOutputFormat.Module, True)
        ' CreateComponents has already refreshed once, so this repeats the push with the same
        ' SysCalc.Data.
        Refresh()
        AddHandler SysC.DataChanged, AddressOf Me.OnFunctionChange
    End Sub

    Public ReadOnly Property Samples() As Integer
        Get
            ' Until a component has been created there is no pattern calculator, so a default of
            ' 64 is reported.
            If FFTpatron Is Nothing Then Return 64
            Return FFTpatron.Samples
        End Get
    End Property


#Region " Manejo de Componentes Frecuenciales "

    ' manejar el graph de visors de cada curva
#Region " Módulos Componentes "

#Region " Componente Módulo "
    Public Property ShowModule() As Boolean
        Get
            Return intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Module)
        End Get
        Set(ByVal Value As Boolean)
            ' The early return skips UpdateComponentState when the flag already matches. The other
            ' three Show setters follow the same pattern for their format.
            If intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Module) = Value Then Return
            UpdateComponentState(MidRange.FFTSystemCalc.EFFTOutputFormat.Module, Value)
        End Set
    End Property
#End Region


#Region " Componente Senos "
    Public Property ShowSineComponents() As Boolean
        Get
            Return intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Sines)
        End Get
        Set(ByVal Value As Boolean)
            If intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Sines) = Value Then Return
            UpdateComponentState(MidRange.FFTSystemCalc.EFFTOutputFormat.Sines, Value)
        End Set
    End Property
#End Region

#Region " Componente Cosenos "
    Public Property ShowCosineComponents() As Boolean
        Get
            Return intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Cosines)
        End Get
        Set(ByVal Value As Boolean)
            If intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Cosines) = Value Then Return
            UpdateComponentState(MidRange.FFTSystemCalc.EFFTOutputFormat.Cosines, Value)
        End Set
    End Property
#End Region

#Region " Componente serie exponencial compleja "

    Public Property ShowExponentialComponents() As Boolean
        Get
            Return intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Exponential)
        End Get
        Set(ByVal Value As Boolean)
            If intShow(MidRange.FFTSystemCalc.EFFTOutputFormat.Exponential) = Value Then Return
            UpdateComponentState(MidRange.FFTSystemCalc.EFFTOutputFormat.Exponential, Value)
        End Set
    End Property

#End Region
#End Region

#Region " Otras propiedades "

    Public Property Visor() As VisorXY
        Get
            Return intVisorFFT
        End Get
        Set(ByVal Value As VisorXY)
            If Value Is Nothing Then
                Debugger.Break()
            Else
                Debugger.Break()
                intVisorFFT = Value
            End If
        End Set
    End Property

    Public Property SystemCalc() As BasicSystemCalc
        Get
            Return SysCalc
        End Get
        Set(ByVal Value As BasicSystemCalc)
            If Value Is Nothing Then
                Debugger.Break()
            Else
                Debugger.Break()
                SysCalc = Value
            End If
        End Set
    End Property

#End Region

#Region " Propiedades para trabajar con los calculadores de sistemas "

    Public ReadOnly Property FFTSystems() As ParallelSystemCalc()
        Get
            ' Reading this property has a side effect: it switches on sines, cosines and
            ' exponential. Any of them not yet built is created and refreshed before the array is
            ' returned.
            ShowSineComponents = True
            ShowCosineComponents = True
            ShowExponentialComponents = True
            Return FFTSysCalcs
        End Get
    End Property

#End Region

    Public ReadOnly Property Graphics() As GraphOfVisorComplexS()
        Get
            Return Govs
        End Get
    End Property

    Public Property [Function]() As CYSANEX.TopLevel.Parsing.[Function]
        Get
            Return intFn
        End Get
        Set(ByVal Value As CYSANEX.TopLevel.Parsing.[Function])
            If Value Is Nothing Then
                Debugger.Break()
            Else
                If Not Value Is intFn Then
                    RemoveHandler intFn.DataChange, AddressOf Me.OnFunctionChange
                    intFn = Value
                    AddHandler intFn.DataChange, AddressOf Me.OnFunctionChange
                End If
            End If
        End Set
    End Property

#End Region

#Region " Private Stuff "

    ''' <summary>
    ''' The work happens only when the flag changes. For example, setting sines False before they
    ''' were ever shown just records False, because the slot is Nothing. Setting them True later
    ''' finds the slot empty and creates the calculator and graph.
    ''' </summary>
    Private Sub UpdateComponentState(ByVal [option] As FFTSystemCalc.EFFTOutputFormat, _
                                     ByVal Value As Boolean)
        If intShow([option]) <> Value Then
            intShow([option]) = Value
            Select Case Value
                Case True
                    If FFTSysCalcs([option]) Is Nothing Then
                        CreateComponents([option])
                    Else
                        ' Re-showing reuses the existing calculator and graph without a new
                        ' Refresh. Hidden calculators keep receiving data in Refresh, so the graph
                        ' is current when it reappears.
                        Govs([option]).Visible = True
                    End If
                Case False
                    ' This guard is needed because the Govs slot is still Nothing for a format
                    ' that was never created.
                    If Not FFTSysCalcs([option]) Is Nothing Then
                        Govs([option]).Visible = False
                    End If
            End Select
        End If
    End Sub

    Private Sub CreateComponents(ByVal [option] As FFTSystemCalc.EFFTOutputFormat)

        ' The pattern calculator is built once and bound to the function current at that moment.
        ' Later components do not rebuild it.
        If FFTpatron Is Nothing Then
            FFTpatron = New FFTSystemCalc(intFn)
            FFTpatron.FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Widall
        End If

        If [option] = FFTSystemCalc.EFFTOutputFormat.Module Then

            If FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Module) Is Nothing Then
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Module) = New FFTSystemCalc(intFn)
            Else
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Module).Function = intFn
            End If
            FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Module).FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Module
            ' CurrentGoV is read immediately after Add, so the stored graph is whatever the visor
            ' reports as current once this calculator has been added. Reordering these two lines
            ' would store a different graph.
            intVisorFFT.Add(FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Module))
            Govs(FFTSystemCalc.EFFTOutputFormat.Module) = intVisorFFT.CurrentGoV
            ' The display mode differs by format: module and exponential use OnlyY, sines use
            ' OnlyYI and cosines use Both.
            Govs(FFTSystemCalc.EFFTOutputFormat.Module).Show = EGraphShowOne.OnlyY
            Govs(FFTSystemCalc.EFFTOutputFormat.Module).Name = "Module Components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Module).BriefDescription = "Module Components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Module).Description = "FFT Module"

        ElseIf [option] = FFTSystemCalc.EFFTOutputFormat.Sines Then

            If FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Sines) Is Nothing Then
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Sines) = New FFTSystemCalc(intFn)
            Else
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Sines).Function = intFn
            End If
            FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Sines).FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Sines
            intVisorFFT.Add(FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Sines))
            Govs(FFTSystemCalc.EFFTOutputFormat.Sines) = intVisorFFT.CurrentGoV
            Govs(FFTSystemCalc.EFFTOutputFormat.Sines).Show = EGraphShowOne.OnlyYI
            Govs(FFTSystemCalc.EFFTOutputFormat.Sines).Name = "Sine components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Sines).BriefDescription = "Sine components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Sines).Description = "FFT Sine"

        ElseIf [option] = FFTSystemCalc.EFFTOutputFormat.Cosines Then

            If FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Cosines) Is Nothing Then
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Cosines) = New FFTSystemCalc(intFn)
            Else
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Cosines).Function = intFn
            End If
            FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Cosines).FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Cosines
            intVisorFFT.Add(FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Cosines))
            Govs(FFTSystemCalc.EFFTOutputFormat.Cosines) = intVisorFFT.CurrentGoV
            Govs(FFTSystemCalc.EFFTOutputFormat.Cosines).Show = EGraphShowOne.Both
            Govs(FFTSystemCalc.EFFTOutputFormat.Cosines).Name = "Cosine components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Cosines).BriefDescription = "Cosine Components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Cosines).Description = "FFT Cosine"

        Else

            If FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Exponential) Is Nothing Then
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Exponential) = New FFTSystemCalc(intFn)
            Else
                FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Exponential).Function = intFn
            End If
            FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Exponential).FFTOutputFormat = FFTSystemCalc.EFFTOutputFormat.Exponential
            intVisorFFT.Add(FFTSysCalcs(FFTSystemCalc.EFFTOutputFormat.Exponential))
            Govs(FFTSystemCalc.EFFTOutputFormat.Exponential) = intVisorFFT.CurrentGoV
            Govs(FFTSystemCalc.EFFTOutputFormat.Exponential).Show = EGraphShowOne.OnlyY
            Govs(FFTSystemCalc.EFFTOutputFormat.Exponential).Name = "Exponential components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Exponential).BriefDescription = "Exponential Components"
            Govs(FFTSystemCalc.EFFTOutputFormat.Exponential).Description = "FFT Exponential Serie"

        End If
        ' The refresh pushes the current data into the new calculator at once, so its graph is not
        ' empty when first shown.
        Refresh()
    End Sub

    Private Sub OnFunctionChange(ByVal sender As Object, ByVal e As EventArgs)
        ' Every data-change notification simply re-runs the whole Refresh.
        Refresh()
    End Sub

    ''' <summary>
    ''' The transform is fed once through FFTpatron, and its result array is then shared with all
    ''' built component calculators.
    ''' </summary>
    Private Sub Refresh()
        If FFTpatron Is Nothing Then Return
        ' When there is no data yet, the components keep whatever they last received.
        If SysCalc.Data Is Nothing Then Exit Sub
        FFTpatron.In(SysCalc.Data)
        Dim tmp As System.Array = FFTpatron.Data
        ' Empty slots are skipped, but visibility is not checked, so hidden components are updated
        ' too.
        For Each FFTSysCalc As FFTSystemCalc In FFTSysCalcs
            If Not FFTSysCalc Is Nothing Then
                ' The result is held as a plain System.Array and indexed late-bound. The first two
                ' elements are passed to each component to derive its own format.
                FFTSysCalc.OrderToCustom(tmp(0), tmp(1))
            End If
        Next
    End Sub

#End Region


End Class
