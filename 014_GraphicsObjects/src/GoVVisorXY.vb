Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports garviTor.BasicCalcs
Imports garviTor.GeneralGeometricFunctions
Imports System.ComponentModel
Imports garviTor
Imports CYSANEX.Math
Imports MidRange
Imports IMidRange
Imports CYSANEX.Math.BVMathFunctions

''' <summary>
''' Clase Madre para la representación de Gráficas de Ondas "En Directo"
''' </summary>
''' <remarks>
''' Esta clase tiene  un componente "sistemas" que almacena los datos para normalizar
''' los valores de plotage.
''' Indices:
''' - X --> Componente X
''' - Y --> Componente Y
''' 
''' M = DX / DY 
''' Ex. DY = 2.2e-06 --> Creciente >> DX=2.2e-08
''' </remarks>
Public Class VisorXYAdvanced
    Inherits VisorXY

#Region "Atributos Privados"

    ''' <summary>
    ''' Almacenada la información relativa a los ejes de la X
    ''' </summary>
    Protected intXAxisProperties As FrameAxisProperties

    ''' <summary>
    ''' Almacenada la información relativa a los ejes de la Y
    ''' </summary>
    Protected intYAxisProperties As FrameAxisProperties

    Protected intAngleType As EAngleType

#End Region
#Region "Constructores"

    Public Sub New()
        MyBase.New()
        intXAxisProperties = New FrameAxisProperties(intFrameCalcX, Me, "X Axis")
        intYAxisProperties = New FrameAxisProperties(intFrameCalcY, Me, "Y Axis")
    End Sub

    Public Sub New(ByVal ControlRender As Control)
        MyBase.New(ControlRender)
        intXAxisProperties = New FrameAxisProperties(intFrameCalcX, Me, "X Axis")
        intYAxisProperties = New FrameAxisProperties(intFrameCalcY, Me, "Y Axis")
    End Sub

#End Region
#Region "Proprieties"
    ''' <summary>
    ''' Retrieve the properties of the X axis of the Visor
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property XAxisProperties() As FrameAxisProperties
        Get
            Return intXAxisProperties
        End Get
    End Property

    ''' <summary>
    ''' Retrieve the properties of the Y axis of the Visor
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property YAxisProperties() As FrameAxisProperties
        Get
            Return intYAxisProperties
        End Get
    End Property

    ''' <summary>
    ''' Acceso a la Gráfica Actual
    ''' </summary>
    <Browsable(False)> _
    Public Property CurrentGoV() As GraphOfVisorSimple
        Get
            Return intCurrentGoV
        End Get
        Set(ByVal Value As GraphOfVisorSimple)
            ' Assigning Nothing is ignored, so the current graph cannot be cleared through
            ' this property.
            If Not Value Is Nothing Then
                intCurrentGoV = Value
            End If
        End Set
    End Property

#End Region

#Region "Métodos Públicos"
    Public Overrides Sub Pan(ByVal Direction As EDirection)
        Me.Pan(Direction, intPanPercentage)
    End Sub


    ''' <summary>
    ''' A percentage of zero or less is ignored. Otherwise the axis offset is scaled by (1 ±
    ''' Percentage/100). For example, an offset of 200 panned by 10 % becomes 180 or 220. Up and
    ''' Left shrink the offset; Down and Right grow it.
    ''' </summary>
    Public Overrides Sub Pan(ByVal Direction As EDirection, ByVal Percentage As Single)
        Dim P As PointF
        If Percentage <= 0 Then Exit Sub

        If Direction = EDirection.Up Then
            P = New PointF(intFrameCalcX.Offset, (intFrameCalcY.Offset * (1 - (Percentage / 100))))
        ElseIf Direction = EDirection.DownLeft Then
            P = New PointF(intFrameCalcX.Offset * (1 - (Percentage / 100)), (intFrameCalcY.Offset * (1 + (Percentage / 100))))
        ElseIf Direction = EDirection.DownRight Then
            P = New PointF((intFrameCalcX.Offset * (1 + (Percentage / 100))), (intFrameCalcY.Offset * (1 + (Percentage / 100))))
        ElseIf Direction = EDirection.Down Then
            P = New PointF(intFrameCalcX.Offset, (intFrameCalcY.Offset * (1 + (Percentage / 100))))
        ElseIf Direction = EDirection.UpLeft Then
            P = New PointF(intFrameCalcX.Offset * (1 - (Percentage / 100)), (intFrameCalcY.Offset * (1 - (Percentage / 100))))
        ElseIf Direction = EDirection.UpRight Then
            P = New PointF(intFrameCalcX.Offset * (1 + (Percentage / 100)), (intFrameCalcY.Offset * (1 - (Percentage / 100))))
        ElseIf Direction = EDirection.Left Then
            P = New PointF(intFrameCalcX.Offset * (1 - (Percentage / 100)), intFrameCalcY.Offset)
        ElseIf Direction = EDirection.Right Then
            P = New PointF(intFrameCalcX.Offset * (1 + (Percentage / 100)), intFrameCalcY.Offset)
        End If

        ' A zoom factor of 1 keeps the scale and only moves the view to the new offset.
        Me.Zoom(1, P)
    End Sub


    Public Overrides Sub Pan(ByVal ToPoint As PointF)
        Me.Zoom(1, ToPoint)
    End Sub

    ''' <summary>
    ''' Fija la escala de las coordenadas y muestra el resultado
    ''' </summary>
    Public Overrides Sub Zoom(ByVal ZoomOption As EZoomType)
        Dim YMaxTmp, YMinTmp As Single, XR, YR As RangeF

        If ZoomOption = EZoomType.PreviousZoom Then
            'Como el previo SIEMPRE esta relacionado con la GRAFICA
            'permito que cada una lo gestione
            ' With no earlier view kept, the view stays as it is.
            If intZoomPreviousRect.IsEmpty Then Exit Sub
            intFrameCalcX.Reset(intZoomPreviousRect.Right, intZoomPreviousRect.Left)
            intFrameCalcY.Reset(intZoomPreviousRect.Bottom, intZoomPreviousRect.Top)
        Else
            ' Without at least one automatically scaled axis there is nothing to fit. The
            ' method then returns without resetting either axis, raising ScaleChange or
            ' repainting.
            If Not GetRangesFromGoVs(XR, YR) Then
                'Necesaria informacion de la excitación antes que nada
                Exit Sub
            End If

            'En las siguientes evaluaciones se tiene en cuenta la necesidad de los
            'cálculos logaritmicos
            If YIsLogaritmic Then
                ' A logarithmic axis needs a strictly positive range. If either bound is zero
                ' or negative, the Y axis properties are switched to LinearFit before the
                ' reset below.
                If YR.Max > 0 And YR.Min > 0 Then
                Else
                    intYAxisProperties.AxisType = EAxisType.Linear
                End If

            End If

            If YR.dx = 0 Then
                If YR.Max > 0 Then
                    YMaxTmp = 2 * YR.Max
                    YMinTmp = 0
                ElseIf YR.Max < 0 Then
                    YMaxTmp = 0
                    YMinTmp = 2 * YR.Min
                ElseIf YR.Max = 0 Then
                End If
            Else
                YMaxTmp = YR.Max
                YMinTmp = YR.Min
            End If

            ' For an angular axis in radians, the fitted range is turned into degrees before
            ' the reset. For example, a range of 0 to π becomes 0 to 180.
            If intFrameCalcY.AxisType = EAxisType.Radians AndAlso intFrameCalcY.AngleType = EAngleType.Radians Then
                YMaxTmp = Rad2Degree(YMaxTmp, True)
                YMinTmp = Rad2Degree(YMinTmp, True)
            End If

            ' Same rule as for Y: a logarithmic X axis with a non-positive bound is switched
            ' to LinearFit.
            If XIsLogaritmic Then
                If XR.Max > 0 And XR.Min > 0 Then
                Else
                    intXAxisProperties.AxisType = EAxisType.Linear
                End If

            End If

            ' The view shown before the fit is kept for Previous, as Zoom(Rect) keeps it.
            intZoomPreviousRect = New RectangleF(intFrameCalcX.Min, intFrameCalcY.Min, intFrameCalcX.GetDY, intFrameCalcY.GetDY)
            If ZoomOption = EZoomType.ZoomByXAndY Then
                intFrameCalcX.Reset(XR.Max, XR.Min)
                ' The Y axis is reset only when the Y data span a non-zero width. When every Y
                ' value is equal (dx = 0), the Y scale keeps its previous limits.
                If YR.dx <> 0 Then intFrameCalcY.Reset(YMaxTmp, YMinTmp)
            ElseIf ZoomOption = EZoomType.ZoomByX Then
                intFrameCalcX.Reset(XR.Max, XR.Min)
            ElseIf ZoomOption = EZoomType.ZoomByY Then
                If YR.dx <> 0 Then intFrameCalcY.Reset(YMaxTmp, YMinTmp)
            End If
        End If

        ' Marks the view as not yet drawn with the new scale. Redraw sets the flag again once
        ' axes and curves have been painted.
        wasRedrawed = False
        RaiseScaleChange(Me, New EventArgs())
        Refresh()
    End Sub

    ''' <summary>
    ''' Verifica si el visor contiene una gráfica vinculada al objeto
    ''' </summary>
    Public Overloads Function Contains(ByVal o As IOutput) As Boolean
        Dim intCont As Integer, tmp As GraphOfVisorSimple

        ' The match is by reference (Is), so an equal but distinct output object counts as a
        ' different one.
        For intCont = 0 To intArrGoV.Count - 1
            tmp = intArrGoV.Item(intCont)
            If o Is tmp.BindedObject Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Añade una curva al visor
    ''' </summary>
    ''' <remarks>Compatibilidad</remarks>
    Public Overrides Sub Add(ByVal O As MidRange.IOutput)
        If O Is Nothing Then
            Exit Sub
        End If

        ' A null output is ignored. So is an output already bound to a graph, which prevents
        ' it from being plotted twice.
        If Not Contains(O) Then
            Add(O, Visor2DGoV.GovCreation.[New])
        End If
    End Sub

    Public Overloads Overrides Sub Add(ByVal O As MidRange.IOutput, ByVal Creation As GovCreation)
        If O Is Nothing Then
            Exit Sub
        End If

        If Not Contains(O) Then
            ' With Creation set to New, or with no current graph, a fresh graph is created and
            ' becomes current first. Otherwise the output joins the graph that is current now.
            If Creation = GovCreation.[New] OrElse intCurrentGoV Is Nothing Then
                Me.CreateGraph()
            End If
            RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            AddHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            intCurrentGoV.Add(O)
        End If

    End Sub

    Public Overloads Overrides Sub Add(ByVal O As MidRange.IOutput, ByVal GraphId As Integer)
        Dim tmp As GraphOfVisorSimple

        If Not Me.Contains(O) Then
            tmp = Me.GetGraph(GraphId)
            ' An unknown id is reported through SendMessage instead of raising an exception,
            ' and the output is not added.
            If tmp Is Nothing Then
                RaiseSendMessage(Me, New MessageEventArgs("Graph with ID = " & GraphId & "Doesn't exist", MessageEventArgs.EMessageType.Error))
            Else
                tmp.Add(O)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Calculadora de frecuencia con 'X' invertida (para las calculadoras logaritmicas)
    ''' </summary>
    ''' <param name="s">Valor del sistema</param>
    Public Overrides Function InvCalc(ByVal s As Double) As Double
        Return intFrameCalcX.Calc(s)
    End Function

    ''' <summary>
    '''  Calculadora de frecuencia
    ''' </summary>
    ''' <param name="s">Valor del sistema</param>
    Public Overrides Function Calc(ByVal s As Double) As Double
        Return intFrameCalcY.Calc(s)
    End Function
    ''' <summary>
    '''  Calculadora de frecuencia sobre el eje x
    ''' </summary>
    ''' <param name="s">Valor del sistema</param>
    Public Overrides Function SCalcX(ByVal s As Double) As Double
        Return intFrameCalcX.Calc(s)
    End Function


    Public Overrides Function SInvCalcX(ByVal s As Double) As Double
        Return intFrameCalcX.CalcInv(s)
    End Function

    ''' <summary>
    '''  Calculadora de frecuencia sobre el eje y
    ''' </summary>
    ''' <param name="s">Valor del sistema</param>
    Public Overrides Function SCalcY(ByVal s As Double) As Double
        Return intFrameCalcY.Calc(s)
    End Function


    Public Overrides Function SInvCalcY(ByVal s As Double) As Double
        Return intFrameCalcY.CalcInv(s)
    End Function

    Public Overrides Function UCalcS(ByVal s As Double) As Double
        ' The X transform is applied first and the Y transform to its result. UInvCalcS
        ' applies the inverses in the reverse order.
        Return intFrameCalcY.UCalcS(intFrameCalcX.UCalcS(s))
    End Function

    Public Overrides Function UInvCalcS(ByVal s As Double) As Double
        Return intFrameCalcX.UInvCalcS(intFrameCalcY.UInvCalcS(s))
    End Function
    ''' <summary>
    ''' Voltaje Desnormalizado para el Eje X
    ''' </summary>
    ''' <param name="s">Valor del Sistema</param>
    ''' <returns>Valor Calculado</returns>
    Public Overrides Function UCalcXS(ByVal s As Double) As Double
        Return intFrameCalcX.UCalcS(s)
    End Function

    ''' <summary>
    ''' Voltaje Desnormalizado para el Eje Y
    ''' </summary>
    ''' <param name="s">Valor del Sistema</param>
    ''' <returns>Valor Calculado</returns>
    Public Overrides Function UCalcYS(ByVal s As Double) As Double
        Return intFrameCalcY.UCalcS(s)
    End Function

    ''' <summary>
    ''' Voltaje Desnormalizado para el Eje X (Inverso)
    ''' </summary>
    ''' <param name="s">Valor del Sistema</param>
    ''' <returns>Valor Calculado</returns>
    Public Overrides Function UInvCalcXS(ByVal s As Double) As Double
        Return intFrameCalcX.UInvCalcS(s)
    End Function

    ''' <summary>
    ''' Voltaje Desnormalizado para el Eje Y (Inverso)
    ''' </summary>
    ''' <param name="s">Valor del Sistema</param>
    ''' <returns>Valor Calculado</returns>
    Public Overrides Function UInvCalcYS(ByVal s As Double) As Double
        Return intFrameCalcY.UInvCalcS(s)
    End Function

    ''' <summary>
    ''' Calcula las coordenadas correctas (Puntos de Pantalla) a partir
    ''' de las coordenedas matemáticas 
    ''' </summary>
    ''' <param name="p">Punto de Coordenendas Matemáticas</param>
    ''' <returns>Punto de Coordenadas de Pantalla</returns>
    Public Overrides Function Coordinate(ByVal p As PointF) As PointF
        Dim newP As PointF
        newP = New PointF(intFrameCalcX.Calc(p.X), intFrameCalcY.Calc(p.Y))
        Return newP
    End Function

    Public Overrides Function Coordinate(ByVal x As Single, ByVal y As Single) As PointF
        Dim newP As PointF
        newP = New PointF(intFrameCalcX.Calc(x), intFrameCalcY.Calc(y))
        Return newP
    End Function

    ''' <summary>
    ''' Cálculo de la coordenada x
    ''' </summary>
    Public Overrides Function XCoordinate(ByVal s As Single) As Single
        Return intFrameCalcX.Calc(s)
    End Function

    ''' <summary>
    ''' Cálculo de la coordenada y
    ''' </summary>
    Public Overrides Function YCoordinate(ByVal s As Single) As Single
        Return intFrameCalcY.Calc(s)
    End Function

#End Region

#Region "Métodos Privados"

    <Browsable(False)> _
    Public Overrides ReadOnly Property YIsLogaritmic() As Boolean
        Get
            ' Both base-10 and natural logarithmic axes count as logarithmic.
            If Me.intFrameCalcY.AxisType = EAxisType.Logarithmic Then Return True
            Return False
        End Get
    End Property

    <Browsable(False)> _
    Public Overrides ReadOnly Property XIsLogaritmic() As Boolean
        Get
            If Me.intFrameCalcX.AxisType = EAxisType.Logarithmic Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Crea una nueva gráfica
    ''' </summary>
    ''' <returns>Valor único para identificar la gráfica 
    ''' (Puede que no sea aprovechado)</returns>
    Protected Function CreateComplexGraph() As Integer
        Dim P1, P2 As Pen
        P1 = New Pen(BVArrayColor.SisColor(BV2DColors.Blue))
        P2 = New Pen(BVArrayColor.SisColor(BV2DColors.Red))
        ' Both pens start blue and red, and their colors are then changed by the number of
        ' graphs already in the list. With three graphs, the first pen uses Blue + 3 and the
        ' second uses color index Abs(9 - 3) = 6.
        intCurrentGoV = New GraphOfVisorComplex(Me, P1, P2, SubGraphType.Module)
        P1.Color = BVArrayColor.SisColor(BV2DColors.Blue + intArrGoV.Count)
        P2.Color = BVArrayColor.SisColor(Math.Abs(9 - intArrGoV.Count))
        P1.Width = 2
        P2.Width = 2
        intCurrentGoV.LineType = TypeOfVisorLine.SolidWithCalculatedPoints
        P1 = Nothing
        P2 = Nothing
        ' The new graph becomes current and is appended, so its position in intArrGoV is the
        ' old Count.
        intArrGoV.Add(intCurrentGoV)
        Return CType(intCurrentGoV, IdentificableBase).Id
    End Function

    ''' <summary>
    ''' Crea una nueva gráfica
    ''' </summary>
    ''' <returns>Valor único para identificar la gráfica 
    ''' (Puede que no sea aprovechado)</returns>
    Protected Overrides Function CreateGraph() As Integer
        Dim P1 As Pen
        P1 = New Pen(BVArrayColor.SisColor(BV2DColors.Blue))
        ' Single-pen variant. The color index is Blue + the number of existing graphs, so
        ' consecutive graphs get different colors.
        intCurrentGoV = New GraphOfVisorComplexS(Me, P1, SubGraphType.Module)
        P1.Color = BVArrayColor.SisColor(BV2DColors.Blue + intArrGoV.Count)
        P1.Width = 2
        intCurrentGoV.LineType = TypeOfVisorLine.SolidWithCalculatedPoints
        ' Only the local reference is dropped; the graph created above was given this pen.
        P1 = Nothing
        intArrGoV.Add(intCurrentGoV)
        Return CType(intCurrentGoV, IdentificableBase).Id
    End Function

    ''' <summary>
    ''' Desvincula una gráfica en función de su identificador
    ''' </summary>
    Public Overloads Function Remove(ByVal IdValue As Integer) As Boolean
        ' IdValue is checked against 0 to Count - 1, and that list position is what gets
        ' removed. Out of range, nothing changes and False is returned.
        If IdValue >= 0 And IdValue < intArrGoV.Count Then
            intCurrentGoV = Me.GetGraph(IdValue)
            RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            intArrGoV.RemoveAt(IdValue)
            ' After a removal there is no current graph until one is created or assigned. The
            ' CurrentGoV setter does not accept Nothing.
            intCurrentGoV = Nothing
            Me.Refresh()
            Return True
        End If
        Return False
    End Function

    Public Overloads Function Remove(ByVal o As IOutput) As Boolean
        ' A negative index means the output is not bound to any graph; False is returned and
        ' nothing is repainted.
        Dim Index As Integer = Me.GetIndex(o)

        If Index >= 0 Then
            intCurrentGoV = Me.GetGraph(Index)
            RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            intArrGoV.Remove(intCurrentGoV)
            intCurrentGoV = Nothing
            Me.Refresh()
            Return True
        End If
        Return False
    End Function


    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)

        ' Nothing is painted while another drawing pass is running or the viewer is hidden.
        If EngineState = EEngineState.Idle And intVisible Then
            ' A pending resize is applied before clearing, so the axes and curves are drawn
            ' with the new size.
            If wasResized Then
                MyBase.DoResize()
            End If
            Me.Clear(sender, p)

            ' The axes are drawn before the curves, so the curves appear on top of the axis
            ' lines.
            intFrameCalcX.Redraw(Me, p)
            intFrameCalcY.Redraw(Me, p)
            RefreshValues(sender, p)
            wasRedrawed = True
        End If
    End Sub

    Private Sub RefreshValues(ByVal sender As Object, ByVal p As PaintEventArgs)
        Dim intCont As Integer, tmp As IGraphOfVisor
        ' Setting EngineState to Drawing blocks re-entry while the graphs paint. A nested call
        ' made during drawing does nothing. Unlike Redraw, this also runs when the state is
        ' NoAttributes.
        If EngineState = EEngineState.Idle Or EngineState = EEngineState.NoAttributes Then
            EngineState = EEngineState.Drawing
            For intCont = 0 To intArrGoV.Count - 1
                tmp = intArrGoV.Item(intCont)
                tmp.Redraw(Me, p)
            Next
            EngineState = EEngineState.Idle
        End If
    End Sub

    Protected Sub RedrawSelectedGraph(ByVal GoV As IGraphOfVisor, ByVal p As PaintEventArgs)
        If EngineState = EEngineState.Idle Or EngineState = EEngineState.NoAttributes Then
            EngineState = EEngineState.Drawing
            GoV.Redraw(Me, p)
            EngineState = EEngineState.Idle
        End If
    End Sub

    Private Sub RefreshCurrentGraph(ByVal sender As Object, ByVal p As PaintEventArgs)
        Me.RedrawSelectedGraph(intCurrentGoV, p)
    End Sub

    ''' <summary>
    ''' Only the X and Y scales of each graph are read here. A scale in ManualPlus state is
    ''' treated as Auto throughout. The first loop stops at the first graph whose X and Y scales
    ''' are both automatic. If none qualifies, State and StateI hold the states of the last
    ''' graph in the list.
    ''' </summary>
    Private Function GetRangesFromGoVs(ByRef Xr As CYSANEX.Math.RangeF, ByRef Yr As CYSANEX.Math.RangeF) As Boolean
        Dim intCont As Integer, tmp As GraphOfVisorSimple, State, StateI As ScaleBasic.LocalEngineState
        Dim Y As BVScale, X As BVScale
        'Verificacion para que se cumpla que las curvas estan
        'autoescaladas
        For intCont = 0 To intArrGoV.Count - 1
            tmp = intArrGoV.Item(intCont)
            State = CType(tmp.ScaleY, ScaleBasic).State
            If State = ScaleBasic.LocalEngineState.Auto Or State = ScaleBasic.LocalEngineState.ManualPlus Then
                State = ScaleBasic.LocalEngineState.Auto
            End If
            StateI = CType(tmp.ScaleX, ScaleBasic).State
            If StateI = ScaleBasic.LocalEngineState.Auto Or StateI = ScaleBasic.LocalEngineState.ManualPlus Then
                StateI = ScaleBasic.LocalEngineState.Auto
            End If
            If State = ScaleBasic.LocalEngineState.Auto And StateI = ScaleBasic.LocalEngineState.Auto Then Exit For
        Next

        ' False is returned only when neither axis is automatic; one automatic axis is enough
        ' to go on. On False the caller's ranges are untouched.
        If State <> ScaleBasic.LocalEngineState.Auto And StateI <> ScaleBasic.LocalEngineState.Auto Then
            Return False
        End If

        Y = New BVScale
        X = New BVScale
        ' Each qualifying graph contributes both its Max and its Min to the merged scale, so
        ' the result spans every automatic curve. Graphs with manual scales are left out even
        ' when the other axis qualifies.
        For intCont = 0 To intArrGoV.Count - 1
            tmp = intArrGoV.Item(intCont)
            If CType(tmp.ScaleY, ScaleBasic).State = ScaleBasic.LocalEngineState.Auto Or CType(tmp.ScaleY, ScaleBasic).State = ScaleBasic.LocalEngineState.ManualPlus Then
                Y.StorageMax(tmp.ScaleY.Max)
                Y.StorageMax(tmp.ScaleY.Min)
            End If
            If CType(tmp.ScaleX, ScaleBasic).State = ScaleBasic.LocalEngineState.Auto Or CType(tmp.ScaleX, ScaleBasic).State = ScaleBasic.LocalEngineState.ManualPlus Then
                X.StorageMax(tmp.ScaleX.Max)
                X.StorageMax(tmp.ScaleX.Min)
            End If
        Next

        ' A range is written back only for an axis judged automatic. For the other axis the
        ' ByRef argument keeps whatever the caller passed in.
        If State = ScaleBasic.LocalEngineState.Auto Then Yr = Y.Range
        If StateI = ScaleBasic.LocalEngineState.Auto Then Xr = X.Range
        Return True
    End Function

    Private Function GetRangesFromGoVs(ByRef Xr As CYSANEX.Math.RangeF, ByRef Yr As CYSANEX.Math.RangeF, ByRef YrI As CYSANEX.Math.RangeF) As Boolean
        Dim intCont As Integer, tmp As GraphOfVisorSimple, State, StateI, StateY As ScaleBasic.LocalEngineState
        Dim Y As BVScale, YI As BVScale, X As BVScale

        'Verificacion para que se cumpla que las curvas estan
        'autoescaladas
        For intCont = 0 To intArrGoV.Count - 1
            tmp = intArrGoV.Item(intCont)
            State = CType(tmp.ScaleY, ScaleBasic).State
            If State = ScaleBasic.LocalEngineState.Auto Or State = ScaleBasic.LocalEngineState.ManualPlus Then
                State = ScaleBasic.LocalEngineState.Auto
            End If
            If TypeOf tmp Is GraphOfVisorComplex Then
                StateY = CType(CType(tmp, GraphOfVisorComplex).ScaleYI, ScaleBasic).State
                If StateY = ScaleBasic.LocalEngineState.Auto Or StateY = ScaleBasic.LocalEngineState.ManualPlus Then
                    StateY = ScaleBasic.LocalEngineState.Auto
                End If
            End If
            StateI = CType(tmp.ScaleX, ScaleBasic).State
            If StateI = ScaleBasic.LocalEngineState.Auto Or StateI = ScaleBasic.LocalEngineState.ManualPlus Then
                StateI = ScaleBasic.LocalEngineState.Auto
            End If
            If (State = ScaleBasic.LocalEngineState.Auto OrElse StateY = ScaleBasic.LocalEngineState.Auto) And _
                StateI = ScaleBasic.LocalEngineState.Auto Then Exit For
        Next

        If State <> ScaleBasic.LocalEngineState.Auto And StateY <> ScaleBasic.LocalEngineState.Auto And _
            StateI <> ScaleBasic.LocalEngineState.Auto Then
            Return False
        End If

        Y = New BVScale
        YI = New BVScale
        X = New BVScale

        For intCont = 0 To intArrGoV.Count - 1
            tmp = intArrGoV.Item(intCont)
            If CType(tmp.ScaleY, ScaleBasic).State = ScaleBasic.LocalEngineState.Auto Or CType(tmp.ScaleY, ScaleBasic).State = ScaleBasic.LocalEngineState.ManualPlus Then
                Y.StorageMax(tmp.ScaleY.Max)
                Y.StorageMax(tmp.ScaleY.Min)
            End If
            If TypeOf tmp Is GraphOfVisorComplex Then
                If CType(CType(tmp, GraphOfVisorComplex).ScaleYI, ScaleBasic).State = ScaleBasic.LocalEngineState.Auto Or CType(CType(tmp, GraphOfVisorComplex).ScaleYI, ScaleBasic).State = ScaleBasic.LocalEngineState.ManualPlus Then
                    YI.StorageMax(CType(tmp, GraphOfVisorComplex).ScaleYI.Max)
                    YI.StorageMax(CType(tmp, GraphOfVisorComplex).ScaleYI.Min)
                End If
            End If

            If CType(tmp.ScaleX, ScaleBasic).State = ScaleBasic.LocalEngineState.Auto Or CType(tmp.ScaleX, ScaleBasic).State = ScaleBasic.LocalEngineState.ManualPlus Then
                X.StorageMax(tmp.ScaleX.Max)
                X.StorageMax(tmp.ScaleX.Min)
            End If
        Next

        If State = ScaleBasic.LocalEngineState.Auto Then Yr = Y.Range
        If StateY = ScaleBasic.LocalEngineState.Auto Then YrI = YI.Range
        If StateI = ScaleBasic.LocalEngineState.Auto Then Xr = X.Range

        Return True
    End Function

    ''' <summary>
    ''' Evento MouseDown capturado
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clicks inside the data area go to the base handler. Any click outside it clears the
        ' current selection.
        If Me.intBorders.DataRectangle.Contains(e.X, e.Y) Then
            MyBase.OnMouseDown(sender, e)
        Else
            Me.intSelectObj.IsSelected = False
            If Me.intBorders.ScreenRectangle.Contains(e.X, e.Y) Then
                ' A click left of the data area and above its bottom edge selects the Y axis.
                ' A click right of its left edge and below its bottom selects the X axis. The
                ' lower-left corner and clicks exactly on an edge select nothing.
                If Me.intBorders.DataRectangle.Left > e.X And Me.intBorders.DataRectangle.Bottom > e.Y Then
                    Me.RaiseSelected(intYAxisProperties, New EventArgs)
                    'Selecciona el frame correspondiente..
                ElseIf Me.intBorders.DataRectangle.Left < e.X And Me.intBorders.DataRectangle.Bottom < e.Y Then
                    Me.RaiseSelected(intXAxisProperties, New EventArgs)
                    'Selecciona el frame correspondiente..
                End If

            End If
        End If
    End Sub

#End Region
#Region "EventosHandle"

    ''' <summary>
    ''' Any change in either axis is announced as a scale change and repaints the viewer.
    ''' </summary>
    Protected Sub OnScaleChanged(ByVal sender As Object, ByVal e As ScaleEventArgs) Handles intFrameCalcX.DataChange, intFrameCalcY.DataChange
        Me.RaiseScaleChange(Me, New EventArgs)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Levanta el evento global
    ''' </summary>
    ''' <param name="sender">Objeto sobre el que se detecta un nuevo cambio</param>
    ''' <param name="e">Evento de variaciones</param>
    Protected Overrides Sub OnDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The zoom follows the axes that autoscale. X only gives ZoomByX, Y only gives
        ' ZoomByY, both give ZoomByXAndY, and neither keeps the current view. PreviousZoom is
        ' used here only to mean "no zoom".
        Dim T As EZoomType
        If intAutoRefresh Then
            If intFrameCalcX.AutoScale Then
                T = EZoomType.ZoomByX
            Else
                T = EZoomType.PreviousZoom
            End If
            If intFrameCalcY.AutoScale Then
                If T = EZoomType.ZoomByX Then
                    T = EZoomType.ZoomByXAndY
                Else
                    T = EZoomType.ZoomByY
                End If
            End If
            'Poner el zoom en caso de que exista
            If T <> EZoomType.PreviousZoom Then
                Me.Zoom(T)
            End If

            Me.RaiseDataChanged(sender, e)
            Me.Refresh()
        Else
            ' With auto-refresh off, the change is passed on but the scales and the display
            ' are left as they are.
            Me.RaiseDataChanged(sender, e)
        End If
    End Sub
#End Region

End Class

'''<comment>
''' This is an Enumeration for the different Axis available 
''' for Autoscaling
'''</comment>
Public Enum AutoScaleTypes
    None = 0
    X = 1
    Y = 2
    ''' <summary>
    ''' Both equals X + Y numerically, although this enum is not marked Flags.
    ''' </summary>
    Both = 3
    ZoomY = 4
    CenterScaleX = 8
    StorageExpand = 16
End Enum

'''<comment>
''' This is a Flagged Enumeration for the different Axis available 
''' for Autoscaling
'''</comment>
<Flags()> _
Public Enum AutoScaleCplxTypes
    ''' <summary>
    ''' The values are single bits, so they combine with Or. For example, X Or YReal = 3.
    ''' </summary>
    None = 0
    X = 1
    YReal = 2
    YImaginary = 4
End Enum

Public Enum EResizeManaged
    Control
    External
End Enum
'''<comment>
''' This Enumeration contains the posible show types to Management of Complex 
''' Representation of Graphs
'''</comment>
Public Enum EGraphShowOne
    Real
    Imaginary
    [Module]
    Angle
    UseCurrent = 4
    Fase = Angle
    Phase = Angle
    Modul = [Module]
    ReIm = [Module]
    OnlyY = Real
    OnlyYI = Imaginary
    Both = Real
End Enum

'''<comment>
''' This Enumeration contains the posible show types to Management of Complex 
''' with Multiples show types Representation of Graphs
'''</comment>
Public Enum EGraphShowMany
    Real
    Imaginary
    Both
    None
End Enum

'''<comment>
''' This Enumeration contains the posible show types to Management of Buttons 
'''</comment>
Public Enum EButtonStyle
    Push
    Toggle
    ButtonToggle = Toggle
    Reverse = Toggle
End Enum
'''<comment>
''' This Enumeration defines the different types of Errors that can be found
''' from the Axis viewpoint
'''</comment>
Public Enum CommonAxisErrors
    Overflow
    InvalidRange
    Unknow
End Enum
'''<comment>
''' Interface for the show type of a Complex Representation
'''</comment>
Public Interface IComplex
    Property Show() As EGraphShowOne

End Interface
'''<comment>
''' Interface for the implementation of table of the different functions that need this capability
''' (Actually only AutoScale Functions)
'''</comment>
Public Interface IAutoRefreshcable
    Property AutoRefresh() As Boolean
End Interface

'''<comment>
''' Interface for the position of the cursors
'''</comment>
Public Interface ICursorPosition
    Property Cursor1Position() As PointF
    Property Cursor2Position() As PointF

End Interface
'''<comment>
''' Interface acting as signal for informing about the intention of being eliminated
'''</comment>
Public Interface IDeleteableEvents

    Event OnDeleteObject(ByVal sender As Object, ByVal e As EventArgs)

    Delegate Sub BeforeDeletedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Event BeforeDeleted As BeforeDeletedEventHandler

End Interface
'''<comment>
''' Interface for Axis properties of a Chart or GraphOfVisor
'''</comment>
Public Interface IFrameAxis
    Inherits IScale, IGraphicsBase, IAutoScalable, IScreen

    Event OnError(ByVal sender As Object, ByVal errDescription As AxisErrorEventArgs)

End Interface
'''<comment>
''' Interface for Axis properties of a Chart or GraphOfVisor
'''</comment>
Public Interface IFrameAxisXY
    Inherits IFrameAxis, IUnScaledCalc

    Property AxisType() As EAxisType
    Property IsHorizontal() As Boolean
End Interface
'''<comment>
''' Interface for the visibility of a graph object
'''</comment>
Public Interface IGraphObject
    Property Show() As Boolean
End Interface
'''<comment>
''' Interface for a graph of a Visor
'''</comment>
Public Interface IGraphOfVisor
    Inherits IIdentificable, IDataChangeEvent, IGraphics, IGraphObject, IObjectBinding, IIconnable
    Sub Clear()
    Property LineType() As TypeOfVisorLine
    Property PointType() As GraphicUtilities.ETypeOfPoint
    Property Pen() As Pen
    ReadOnly Property ScaleX() As IScale
    ReadOnly Property ScaleY() As IScale
    ReadOnly Property Lines() As Object()
    Property Visor() As IVisorBase

End Interface
'''<comment>
''' Interface for a complex graph of a Visor
'''</comment>
Public Interface IGraphOfVisorComplex
    Inherits IGraphOfVisor

    ReadOnly Property ScaleYI() As IScale
    ReadOnly Property ImaginaryLines() As Object()

End Interface
