' Plots Laplace functions and root loci on the complex plane. VisorComplexPlain is the viewer. Its
' Add overloads give each bound object its own GraphOfVisorComplexPlain, skip objects already
' bound, subscribe to the graph's DataChanged and then repaint. A root locus also adds its direct
' and feedback functions, and its global feedback object when that is a LaplaceFunction, as
' separate graphs. Each graph keeps its raw data in ArrayData and maps it to screen PointF arrays
' through the parent visor's Coordinate. It rebuilds those points when the source reports a change
' or the visor's scale changes, and Redraw paints either pole and zero markers or real and
' imaginary branch lines.
Option Explicit On 

Imports MidRange
Imports IMidRange
Imports System.Drawing
Imports System.Windows.Forms
Imports garviTor
Imports System.ComponentModel

Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.Math

#Region " VisorComplexPlain "
Public Class VisorComplexPlain
    Inherits VisorXYAdvanced

    ''' <summary>
    ''' Axis settings for the real (X) and imaginary (Y) axes. Each is built over the frame
    ''' calculator for that axis and owned by this visor.
    ''' </summary>
    Protected intXFrmAxsPrp, intYFrmAxsPrp As FrameAxisCplxProperties

    Public Sub New()
        MyBase.New()
        intXFrmAxsPrp = New FrameAxisCplxProperties(intFrameCalcX, Me, "Real Axis")
        intYFrmAxsPrp = New FrameAxisCplxProperties(intFrameCalcY, Me, "Imaginary Axis")
    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, but passes the rendering control to the base.
    ''' </summary>
    Public Sub New(ByVal ControlRender As System.Windows.Forms.Control)
        MyBase.New(ControlRender)
        intXFrmAxsPrp = New FrameAxisCplxProperties(intFrameCalcX, Me, "Real Axis")
        intYFrmAxsPrp = New FrameAxisCplxProperties(intFrameCalcY, Me, "Imaginary Axis")
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property XAxisProperties() As FrameAxisCplxProperties
        Get
            Return intXFrmAxsPrp
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property YAxisProperties() As FrameAxisCplxProperties
        Get
            Return intYFrmAxsPrp
        End Get
    End Property

#Region " Managment of Grafic Objects "
    ''' <summary>
    ''' Exposes the current graph typed for this visor. Assigning Nothing is ignored, so the current
    ''' graph can't be cleared through this setter.
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property CurrentGoV() As GraphOfVisorComplexPlain
        Get
            If Not intCurrentGoV Is Nothing Then
                Return CType(intCurrentGoV, GraphOfVisorComplexPlain)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As GraphOfVisorComplexPlain)
            If Not Value Is Nothing Then intCurrentGoV = Value
        End Set
    End Property

    ''' <summary>
    ''' Binds a root locus to a new graph, then adds its related Laplace functions as graphs of
    ''' their own. For example, say the direct and feedback functions are not yet shown and the
    ''' global feedback object is a LaplaceFunction: that yields four new graphs, coloured by
    ''' consecutive palette entries from CreateGraph. Nothing happens if the locus is already bound.
    ''' </summary>
    Public Overloads Sub Add(ByVal RL As CYSANEX.TopLevel.Laplace.RootLocusBase)
        If Not Contains(RL) Then
            ' CreateGraph sets intCurrentGoV, which the next two lines rely on.
            CreateGraph()
            CType(intCurrentGoV, GraphOfVisorComplexPlain).Add(RL)
            AddHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged

            ' Raised across the nested Adds, each of which ends in Refresh, and lowered before the
            ' single Refresh below.
            intDisableRefresh = True
            ' Add(LaplaceFunction) skips Nothing and any function already bound.
            Add(RL.LaplaceDirectObject)
            Add(RL.LaplaceFeedbackObject)
            ' Added only when it is a LaplaceFunction; any other type is left out.
            If TypeOf (RL.LaplaceGlobalFeedBackedObject) Is LaplaceFunction Then _
            Add(CType(RL.LaplaceGlobalFeedBackedObject, LaplaceFunction))
            intDisableRefresh = False
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each new function gets its own graph. Nothing and functions already bound are ignored.
    ''' </summary>
    Public Overloads Sub Add(ByVal Lap As CYSANEX.TopLevel.Laplace.LaplaceFunction)
        If Lap Is Nothing Then Exit Sub
        If Not Contains(Lap) Then
            CreateGraph()
            CType(intCurrentGoV, GraphOfVisorComplexPlain).Add(Lap)
            AddHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Compares by reference against each graph's BindedObject while walking a snapshot of
    ''' intArrGoV. A graph's BindedObject returns its root locus first, then its function.
    ''' </summary>
    Public Overloads Function Contains(ByVal RL As CYSANEX.TopLevel.Laplace.RootLocusBase) As Boolean
        Dim Gov As GraphOfVisorComplexPlain
        If RL Is Nothing Then Return False
        For Each Gov In intArrGoV.ToArray
            If RL Is Gov.BindedObject Then Return True
        Next
        Return False
    End Function

    Public Overloads Function Contains(ByVal Lap As CYSANEX.TopLevel.Laplace.LaplaceFunction) As Boolean
        Dim Gov As GraphOfVisorComplexPlain
        If Lap Is Nothing Then Return False
        For Each Gov In intArrGoV.ToArray
            If Lap Is Gov.BindedObject Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates a graph, makes it current and appends it to intArrGoV. The palette index is the
    ''' graph count before the append, so the first graph takes SisColor(0), the second SisColor(1),
    ''' and so on. Returns the new graph's Id.
    ''' </summary>
    Protected Overrides Function CreateGraph() As Integer
        Dim un As New Pen(Color.AliceBlue)
        intCurrentGoV = New GraphOfVisorComplexPlain(Me, un, _
                              IMidRange.SubGraphType.ComplexExactValue)
        un.Color = BVArrayColor.SisColor(0 + intArrGoV.Count)
        un.Width = 2
        intCurrentGoV.LineType = TypeOfVisorLine.SolidWithCalculatedPoints
        intCurrentGoV.PointType = GraphicUtilities.ETypeOfPoint.Circle
        intArrGoV.Add(intCurrentGoV)
        Return intCurrentGoV.Id
    End Function
#End Region

#Region " Scaling Views "
    ''' <summary>
    ''' Merges the shown X and Y ranges of the graphs into Xr and Yr. Returns False, leaving both
    ''' untouched, when neither tested state is Show. Otherwise each ByRef range is written only
    ''' when its state is Show.
    ''' </summary>
    Private Function GetRangesFromGoVs(ByRef Xr As CYSANEX.Math.RangeF, ByRef Yr As CYSANEX.Math.RangeF) As Boolean
        Dim GoV As GraphOfVisorSimple, i As Integer, sty, stx As MidRange.ScaleBasic.LocalEngineState
        'Averiguo que ambas escalas tienen shows
        For i = 0 To intArrGoV.Count - 1
            GoV = CType(intArrGoV(i), GraphOfVisorSimple)
            sty = CType(GoV.ScaleY, MidRange.ScaleBasic).State
            ' ShowYZero counts as Show. The loop stops at the first graph where both axes show;
            ' otherwise sty and stx keep the states of the last graph.
            If sty = MidRange.ScaleBasic.LocalEngineState.Show Or sty = MidRange.ScaleBasic.LocalEngineState.ShowYZero _
            Then sty = MidRange.ScaleBasic.LocalEngineState.Show
            stx = CType(GoV.ScaleX, MidRange.ScaleBasic).State
            If stx = MidRange.ScaleBasic.LocalEngineState.Show Or stx = MidRange.ScaleBasic.LocalEngineState.ShowYZero _
            Then stx = MidRange.ScaleBasic.LocalEngineState.Show
            If sty = MidRange.ScaleBasic.LocalEngineState.Show And stx = MidRange.ScaleBasic.LocalEngineState.Show Then Exit For
        Next

        ' Both states must fail for an early False, so one showing axis is enough to continue.
        If sty <> MidRange.ScaleBasic.LocalEngineState.Show And stx <> MidRange.ScaleBasic.LocalEngineState.Show Then Return False

        Dim ys As New MidRange.BVScale, xs As New MidRange.BVScale, bvs As New MidRange.BVScale

        ' Every graph whose axis state is Show or ShowYZero feeds both its Max and Min into that
        ' axis's BVScale.
        For i = 0 To intArrGoV.Count - 1
            GoV = CType(intArrGoV(i), GraphOfVisorSimple)
            Select Case CType(GoV.ScaleY, MidRange.ScaleBasic).State
                Case MidRange.ScaleBasic.LocalEngineState.Show, _
                     MidRange.ScaleBasic.LocalEngineState.ShowYZero
                    ys.StorageMax(GoV.ScaleY.Max)
                    ys.StorageMax(GoV.ScaleY.Min)
            End Select
            Select Case CType(GoV.ScaleX, MidRange.ScaleBasic).State
                Case MidRange.ScaleBasic.LocalEngineState.Show, _
                     MidRange.ScaleBasic.LocalEngineState.ShowYZero
                    xs.StorageMax(GoV.ScaleX.Max)
                    xs.StorageMax(GoV.ScaleX.Min)
            End Select
        Next

        If sty = MidRange.ScaleBasic.LocalEngineState.Show Then Yr = ys.Range
        If stx = MidRange.ScaleBasic.LocalEngineState.Show Then Xr = xs.Range
        Return True
    End Function
#End Region

#Region " Methods "
    ''' <summary>
    ''' DataChanged is always forwarded to listeners. The repaint happens only when auto refresh is
    ''' on, and comes after the event.
    ''' </summary>
    Protected Overrides Sub OnDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If intAutoRefresh Then
            RaiseDataChanged(sender, e)
            Refresh()
        Else
            RaiseDataChanged(sender, e)
        End If
    End Sub
#End Region

End Class
#End Region

#Region " GraphOfVisorComplexPlain "
Partial Public Class GraphOfVisorComplexPlain
    Inherits GraphOfVisorSimple

    ''' <summary>
    ''' Bound Laplace function. While it is set, Redraw paints poles and zeros and
    ''' MannageDataChanged rereads its singularities.
    ''' </summary>
    Protected intLap As LaplaceFunction
    ''' <summary>
    ''' Bound root locus, used by Redraw and MannageDataChanged only when no function is bound.
    ''' </summary>
    Protected intRL As CYSANEX.TopLevel.Laplace.RootLocusBase
    ''' <summary>
    ''' Screen lines of the imaginary parts of root locus branches, kept parallel to intArrayLinesR,
    ''' which holds the real parts.
    ''' </summary>
    Protected intArrayLinesI As ArrayList
    ''' <summary>
    ''' Screen points of poles and zeros, rebuilt by UpdatePoints(Singularity()) and drawn as
    ''' crosses and circles.
    ''' </summary>
    Private intPoles As PointF(), intCeros As PointF(), intSingularities As Singularity()

    Public Sub New(ByVal ParentVisor As IVisorBase, _
                ByVal Pen1 As Pen, ByVal TypeOfComplexValue As IMidRange.SubGraphType)
        MyBase.New(ParentVisor, Pen1, TypeOfComplexValue)
        TypeOfSubGraph = TypeOfComplexValue
    End Sub

    ''' <summary>
    ''' Sets this graph's defaults before handing over to the base. These include the imaginary-line
    ''' list that UpdatePoints and MannageDataChanged clear.
    ''' </summary>
    Protected Overrides Sub Initialize(ByVal UsedPen As Pen, ByVal ParentVisor As IVisorBase)
        intBriefDesc = "Graph Of Visor of Complex Plain"
        intName = "GraphOfVisorCP"
        intArrayLinesI = New ArrayList
        intVisible = True
        intAutoShow = True
        intLineType = TypeOfVisorLine.Solid
        ' Loads GoV.ico from the resources embedded alongside this type.
        intIcon = New Icon(Me.GetType, "GoV.ico")
        MyBase.Initialize(UsedPen, ParentVisor)
    End Sub

    'CurrentBranch
    Protected intSingType As SingularityType
    ''' <summary>
    ''' Chooses which root locus lines Redraw paints. Composite or PartOfTheReal show the real-part
    ''' lines, CompletePartOfTheImaginary the imaginary-part lines, and other values show none. It
    ''' has no effect while a function is bound.
    ''' </summary>
    <System.ComponentModel.Description("Permite seleccionar que SubRama se muestra")> _
    Public Property SubBranchShowed() As SingularityType
        Get
            Return intSingType
        End Get
        Set(ByVal Value As SingularityType)
            ' Same value: skip rebuilding points and repainting.
            If intSingType = Value Then Exit Property
            intSingType = Value
            UpdatePoints()
            intWasModified = True
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Reading gives the root locus first, then the function, then ptrObject. Writing stores the
    ''' value in the field matching its type without clearing the others; a value of neither kind
    ''' must cast to IOutput.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property BindedObject() As Object
        Get
            If Not intRL Is Nothing Then Return intRL
            If Not intLap Is Nothing Then Return intLap
            Return ptrObject
        End Get
        Set(ByVal Value As Object)
            If TypeOf Value Is CYSANEX.TopLevel.Laplace.LaplaceFunction Then
                intLap = CType(Value, CYSANEX.TopLevel.Laplace.LaplaceFunction)
            ElseIf TypeOf Value Is CYSANEX.TopLevel.Laplace.RootLocusBase Then
                intRL = CType(Value, CYSANEX.TopLevel.Laplace.RootLocusBase)
            Else
                ptrObject = CType(Value, MidRange.IOutput)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Binds a Laplace function. It stops listening to ptrObject and keeps the singularities as the
    ''' graph's only data. It then builds pole and zero points, announces the change and listens for
    ''' the function's DataChange.
    ''' </summary>
    Public Shadows Sub Add(ByVal Lap As CYSANEX.TopLevel.Laplace.LaplaceFunction)
        If Not ptrObject Is Nothing Then RemoveHandler CType(ptrObject, IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
        ' Must come before UpdatePoints, which reads the pole and zero counts and the
        ' singularities from intLap.
        intLap = Lap
        ArrayData.Clear()
        If Not Lap.Singularities Is Nothing Then
            ArrayData.Add(Lap.Singularities)
            UpdatePoints(Lap.Singularities)
            RaiseDataChanged(Me, New EventArgs)
        End If
        intLineType = TypeOfVisorLine.OnlyCalculatedPoints
        AddHandler Lap.DataChange, AddressOf MannageDataChanged
    End Sub

    ''' <summary>
    ''' Binds a root locus the same way: its Data is the only data entry, and its DataChanged
    ''' triggers rebuilding.
    ''' </summary>
    Public Shadows Sub Add(ByVal RL As CYSANEX.TopLevel.Laplace.RootLocusBase)
        If Not ptrObject Is Nothing Then RemoveHandler CType(ptrObject, IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
        intRL = RL
        ArrayData.Clear()
        If Not intRL.Data Is Nothing Then
            ArrayData.Add(intRL.Data)
            UpdatePoints(intRL.Data)
            RaiseDataChanged(Me, New EventArgs)
        End If
        ' OnlyCalculatedPoints also makes Redraw(e, Alist) keep this line type for arrays of more
        ' than 201 points.
        intLineType = TypeOfVisorLine.OnlyCalculatedPoints
        ' Alpha 150 of 255 makes locus lines semi-transparent while keeping the pen's palette
        ' colour.
        intPen.Color = Color.FromArgb(150, intPen.Color.R, intPen.Color.G, intPen.Color.B)
        AddHandler intRL.DataChanged, AddressOf MannageDataChanged
    End Sub

#Region " Update the Lines of GoV "
    ''' <summary>
    ''' Rebuilds every screen line from ArrayData. The real and imaginary lists are cleared first so
    ''' nothing is drawn twice.
    ''' </summary>
    Protected Overrides Sub UpdatePoints()
        intArrayLinesR.Clear()
        intArrayLinesI.Clear()
        Dim i As Integer
        For i = 0 To ArrayData.Count - 1
            UpdatePoints(ArrayData(i))
        Next
    End Sub

    ''' <summary>
    ''' Dispatches by runtime type. Any array is caught by the first test and goes to
    ''' UpdatePoints(Array); single points go into the real-part list. Unrecognised types reach
    ''' Stop, which suspends execution.
    ''' </summary>
    Protected Overrides Sub UpdatePoints(ByVal o As Object)
        If TypeOf o Is Array Then
            UpdatePoints(CType(o, System.Array))
        ElseIf TypeOf o Is ComplexUndefinied() Then
            Dim Pts(CType(o, System.Array).GetUpperBound(0)) As Drawing.PointF
            UpdatePoints(CType(o, ComplexUndefinied()), Pts)
            intArrayLinesR.Add(Pts)
        ElseIf TypeOf o Is System.Drawing.PointF() Then
            Dim Pts(CType(o, System.Array).GetUpperBound(0)) As Drawing.PointF
            UpdatePoints(CType(o, System.Drawing.PointF()), Pts)
            intArrayLinesR.Add(Pts)
        ElseIf TypeOf o Is PointC() Then
            Dim PtsR(CType(o, System.Array).GetUpperBound(0)) As Drawing.PointF
            Dim PtsI(CType(o, System.Array).GetUpperBound(0)) As Drawing.PointF
            UpdatePoints(CType(o, PointC()), PtsR, PtsI)
            intArrayLinesR.Add(PtsR)
        ElseIf TypeOf o Is Drawing.PointF Then
            Dim Pt As PointF
            UpdatePoints(CType(o, Drawing.PointF), Pt)
            intArrayLinesR.Add(Pt)
        ElseIf TypeOf o Is PointC Then
            Dim PtR As PointF, PtI As PointF
            UpdatePoints(CType(o, PointC), PtR, PtI)
            intArrayLinesR.Add(PtR)
        Else
            Stop
        End If
    End Sub

    'Genera el grafico de los puntos que recibe.
    Protected Overloads Sub UpdatePoints(ByVal C As ComplexUndefinied(), _
                                         ByVal AList As ArrayList)
        ' Sized to match C, filled in place, then appended to the list the caller chose, real or
        ' imaginary.
        Dim Ptos(C.GetUpperBound(0)) As Drawing.PointF
        UpdatePoints(C, Ptos)
        AList.Add(Ptos)
    End Sub

    'Genera el grafico de los puntos que recibe.
    Protected Overloads Overrides Sub UpdatePoints(ByVal A As System.Array)
        If TypeOf A Is Singularity() Then
            UpdatePoints(CType(A, Singularity()))
        ElseIf TypeOf A Is ComplexUndefinied() Then
            Dim Ptos(A.GetUpperBound(0)) As Drawing.PointF
            UpdatePoints(CType(A, ComplexUndefinied()), Ptos)
            intArrayLinesR.Add(Ptos)
        ElseIf TypeOf A Is Branch() Then
            Dim rm As Branch
            For Each rm In A
                UpdatePoints(rm.Values(ConstantSign.Real), _
                             intArrayLinesR)
                UpdatePoints(rm.Values(ConstantSign.Imaginary), _
                             intArrayLinesI)
            Next
        Else
            MyBase.UpdatePoints(A)
        End If
    End Sub

    ''' <summary>
    ''' Places each value at (real, imaginary) in the array the caller sized.
    ''' </summary>
    Protected Overloads Function UpdatePoints(ByVal C As ComplexUndefinied(), ByVal escP As PointF()) As Boolean
        ' escP must hold at least as many elements as C. Coordinate maps through the parent visor,
        ' so these points go stale when its scale changes, which is why OnVisorScaleChanged
        ' rebuilds them.
        For i As Integer = 0 To C.GetUpperBound(0)
            escP(i) = intParentVisor.Coordinate(C(i).Real, C(i).Imaginary)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Maps one singularity to screen coordinates through the parent visor.
    ''' </summary>
    Protected Overloads Function UpdatePoints(ByVal s As Singularity, ByRef escP As PointF) As Boolean
        escP = intParentVisor.Coordinate(s.Real, s.Imaginary)
        Return True
    End Function

    Protected Overloads Sub UpdatePoints(ByVal Sngs As Singularity())
        ' c0 counts poles stored and c1 zeros; both start at 0.
        Dim c0, c1 As Integer
        Dim Ptos As PointF
        Dim sng As Singularity
        ' The arrays are sized from PoleCount and ZeroCount, so those counts must equal the number
        ' of Pole and non-Pole singularities. For example, 2 poles and 1 zero give intPoles(0..1)
        ' and intCeros(0); a kind with none gets an empty array. Every singularity that is not a
        ' Pole is stored as a zero.
        ReDim intPoles(intLap.PoleCount - 1)
        ReDim intCeros(intLap.ZeroCount - 1)
        ' The argument is not read: the loop walks intLap.Singularities, so intLap must be set
        ' first.
        For Each sng In intLap.Singularities
            UpdatePoints(sng, Ptos)
            If sng.SingularitieType = SingType.Polo Then
                intPoles(c0) = Ptos
                c0 += 1
            Else
                intCeros(c1) = Ptos
                c1 += 1
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Empties only the real-part lines. ArrayData stays, so a later UpdatePoints rebuilds them.
    ''' </summary>
    Public Overloads Overrides Sub Clear()
        intArrayLinesR.Clear()
    End Sub

#Region " Scan Values "
    ''' <summary>
    ''' Feeds data values into this graph's X and Y scales by runtime type. Specific array types are
    ''' tested before the generic Array case, which recurses into each element. Values of any other
    ''' type are skipped without effect.
    ''' </summary>
    Protected Overrides Sub Scan(ByVal o As Object)
        If TypeOf o Is PointF() Then
            Scan(CType(o, PointF()))
        ElseIf TypeOf o Is Singularity() Then
            Scan(CType(o, Singularity()))
        ElseIf TypeOf o Is ComplexUndefinied() Then
            Scan(CType(o, ComplexUndefinied()))
        ElseIf TypeOf o Is PointF Then
            Scan(CType(o, PointF))
        ElseIf TypeOf o Is CYSANEX.Math.PointC Then
            Scan(CType(o, CYSANEX.Math.PointC))
        ElseIf TypeOf o Is CYSANEX.Math.PointC() Then
            Scan(CType(o, CYSANEX.Math.PointC()))
        ElseIf TypeOf o Is Array Then
            Dim elem As Object
            For Each elem In CType(o, IEnumerable)
                Scan(elem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Real parts feed the X scale and imaginary parts the Y scale, so the scanned range spans
    ''' every value.
    ''' </summary>
    Protected Overloads Sub Scan(ByVal C As ComplexUndefinied())
        Dim cp As ComplexUndefinied
        For Each cp In C
            intScaleY.StorageMax(cp.Imaginary)
            intScaleX.StorageMax(cp.Real)
        Next
    End Sub

    ''' <summary>
    ''' Same mapping for poles and zeros: real to X, imaginary to Y.
    ''' </summary>
    Protected Overloads Sub Scan(ByVal s As Singularity())
        Dim cp As Singularity
        For Each cp In s
            intScaleY.StorageMax(cp.Imaginary)
            intScaleX.StorageMax(cp.Real)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the graph when its source reports a change; a bound function takes precedence over
    ''' a root locus, and with neither the base handles it. The old data and lines are dropped, and
    ''' the new data becomes the only ArrayData entry. With autoscaling on, scales are rescanned
    ''' before points are remapped, and DataChanged is raised even when the source has no data.
    ''' </summary>
    Protected Overloads Overrides Sub MannageDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not intLap Is Nothing Then
            wasScanned = False
            ArrayData.Clear()
            intArrayLinesR.Clear()
            intArrayLinesI.Clear()
            If Not intLap.Singularities Is Nothing Then
                Dim o As Object = intLap.Singularities
                ArrayData.Add(o)
                ' Only axes flagged in intAutoScale are reset, but Scan feeds both scales. For
                ' example, with only X set, X restarts from the new values while Y keeps its
                ' earlier extremes and can only widen.
                If intAutoScale <> AutoScaleTypes.None Then
                    If (intAutoScale And AutoScaleTypes.X) = AutoScaleTypes.X Then CType(intScaleX, ScaleBasic).Reset(False)
                    If (intAutoScale And AutoScaleTypes.Y) = AutoScaleTypes.Y Then CType(intScaleY, ScaleBasic).Reset(False)
                    Scan(o)
                End If
                UpdatePoints(o)
            End If
            RaiseDataChanged(Me, New EventArgs)
        ElseIf Not intRL Is Nothing Then
            wasScanned = False
            ArrayData.Clear()
            intArrayLinesR.Clear()
            intArrayLinesI.Clear()
            If Not intRL.Data Is Nothing Then
                Dim o As Object = intRL.Data
                ArrayData.Add(o)
                ' Same rescan rule as for a bound function.
                If intAutoScale <> AutoScaleTypes.None Then
                    If (intAutoScale And AutoScaleTypes.X) = AutoScaleTypes.X Then CType(intScaleX, ScaleBasic).Reset(False)
                    If (intAutoScale And AutoScaleTypes.Y) = AutoScaleTypes.Y Then CType(intScaleY, ScaleBasic).Reset(False)
                    Scan(o)
                End If
                UpdatePoints(o)
            End If
            RaiseDataChanged(Me, New EventArgs)
        Else
            MyBase.MannageDataChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Screen points depend on the visor's scale, so all of them are remapped. The graph is marked
    ''' modified but not repainted here.
    ''' </summary>
    Protected Overrides Sub OnVisorScaleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdatePoints()
        intWasModified = True
    End Sub

#Region " Methods "
    ''' <summary>
    ''' Paints only inside the visor's data rectangle. A bound function draws zeros as circles and
    ''' poles as crosses, size 6; otherwise SubBranchShowed picks the real or imaginary locus lines.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal e As PaintEventArgs)
        If intVisible = False Then Exit Sub
        ' Graphics.Clip returns a copy of the current clip. It is saved here, then put back and
        ' disposed at the end.
        Dim rg As Region = e.Graphics.Clip
        e.Graphics.SetClip(intParentVisor.DataRectangle)
        If Not intLap Is Nothing Then
            If Not intCeros Is Nothing Then
                Dim m As PointF
                For Each m In intCeros
                    GraphicUtilities.DrawPoint(e.Graphics, intPen, m, GraphicUtilities.ETypeOfPoint.Circle, 6)
                Next
            End If
            If Not intPoles Is Nothing Then
                Dim m As PointF
                For Each m In intPoles
                    GraphicUtilities.DrawPoint(e.Graphics, intPen, m, _
                                               GraphicUtilities.ETypeOfPoint.Cross, 6)
                Next
            End If

        Else
            If intSingType = SingularityType.Composite OrElse _
               intSingType = SingularityType.PartOfTheReal Then
                Redraw(e, intArrayLinesR)
            End If
            If intSingType = SingularityType.CompletePartOfTheImaginary Then
                Redraw(e, intArrayLinesI)
            End If
        End If
        e.Graphics.Clip = rg
        rg.Dispose()
    End Sub

    ''' <summary>
    ''' Draws each entry of a line list, which is either a single point or an array of points;
    ''' anything else reaches Stop.
    ''' </summary>
    Protected Overloads Sub Redraw(ByVal e As System.Windows.Forms.PaintEventArgs, _
                                 ByVal Alist As ArrayList)
        Dim i As Integer
        For i = 0 To Alist.Count - 1
            If TypeOf Alist(i) Is PointF Then
                DrawValues(CType(Alist(i), PointF), e.Graphics)
            ElseIf TypeOf Alist(i) Is PointF() Then
                ' An upper bound above 200 means more than 201 points. Such an array is drawn as
                ' Solid when AutoShow is on and the line type is not OnlyCalculatedPoints. For
                ' example, 250 points with SolidWithCalculatedPoints are drawn with Solid instead.
                If CType(Alist(i), Array).GetUpperBound(0) > 200 And _
                intAutoShow And Not intLineType = TypeOfVisorLine.OnlyCalculatedPoints Then
                    DrawValues(CType(Alist(i), PointF()), e.Graphics, TypeOfVisorLine.Solid)
                Else
                    DrawValues(CType(Alist(i), PointF()), e.Graphics)
                End If
            Else
                Stop
            End If
        Next
    End Sub

#End Region

End Class
#End Region
