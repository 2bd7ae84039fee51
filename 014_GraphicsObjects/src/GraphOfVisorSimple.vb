' Plots the data of a bound output object on a parent visor. Raw data from the bound object is
' kept in ArrayData. It is mapped through the visor's Coordinate into screen polylines and lone
' points in intArrayLinesR, and Redraw paints those clipped to the visor's data rectangle. A
' DataChanged event from the bound object, or a ScaleChange event from the visor, rebuilds the
' screen entries from ArrayData, so the raw list is the source the drawn list is derived from.
' Axis extents are fed into the scales lazily by Scan when ScaleX or ScaleY is read, guarded by
' wasScanned, which each data replacement resets.
Imports System.Drawing
Imports System.ComponentModel
Imports garviTor
Imports garviTor.StatisticFunctions
Imports System.Math


Partial Public Class GraphOfVisorSimple
    Inherits GraphOfVisorBase
    Implements IGraphOfVisor, IImageChange, CYSANEX.Math.ICalcU, CYSANEX.Math.ICalcSC

    Protected TypeOfSubGraph As IMidRange.SubGraphType

    Protected intAutoScale As AutoScaleTypes
    ''' <summary>
    ''' Set after each scale-driven rebuild of the screen points; nothing in this class clears it.
    ''' </summary>
    Protected intWasModified As Boolean
    ''' <summary>
    ''' True once Scan() has fed the ArrayData extents to the scales; Add(IOutput) and
    ''' MannageDataChanged reset it so the next ScaleX or ScaleY read rescans.
    ''' </summary>
    Protected wasScanned As Boolean

    Public Sub New(ByVal ParentVisor As IVisorBase, ByVal Pen1 As Pen, _
    ByVal TypeOfComplexValue As IMidRange.SubGraphType)
        MyBase.New(ParentVisor, Pen1)
        TypeOfSubGraph = TypeOfComplexValue
    End Sub


    ''' <summary>
    ''' Defaults are assigned first and the base initialization runs last; the icon is loaded from
    ''' the GoV.ico manifest resource scoped to this type's namespace, and auto-scaling covers the Y
    ''' axis only.
    ''' </summary>
    Protected Overrides Sub Initialize(ByVal UsedPen As Pen, ByVal ParentVisor As IVisorBase)
        intBriefDesc = "Graph Of Visor"
        intName = "GraphOfVisor"
        intIcon = New Icon(Me.GetType(), "GoV.ico")
        intVisible = True
        intAutoShow = True
        intLineType = TypeOfVisorLine.Solid
        intAutoScale = AutoScaleTypes.Y

        MyBase.Initialize(UsedPen, ParentVisor)
    End Sub

    Public Property Pen() As System.Drawing.Pen Implements IGraphOfVisor.Pen
        Get
            Return MyBase.intPen
        End Get
        Set(ByVal Value As System.Drawing.Pen)
            ' A Nothing pen is ignored and the current pen stays.
            If Value Is Nothing Then Exit Property
            MyBase.intPen = Value
        End Set
    End Property

    Public ReadOnly Property ScaleX() As IMidRange.IScale Implements IGraphOfVisor.ScaleX
        Get
            ' Scan first so the scale has seen the extremes of the current data; it returns at
            ' once while wasScanned is set.
            Scan()
            Return intScaleX
        End Get
    End Property

    Public ReadOnly Property ScaleY() As IMidRange.IScale Implements IGraphOfVisor.ScaleY
        Get
            Scan()
            Return intScaleY
        End Get
    End Property

    <Browsable(False)> Public Overridable ReadOnly Property Lines() As Object() Implements IGraphOfVisor.Lines
        Get
            ' A snapshot array of the drawn entries, each either a single PointF or a PointF()
            ' polyline.
            Return intArrayLinesR.ToArray
        End Get
    End Property

    Public Property Visor() As IVisorBase Implements IGraphOfVisor.Visor
        Get
            Return intParentVisor
        End Get
        Set(ByVal Value As IVisorBase)
            If Value Is Nothing Then Exit Property
            ' Only a different visor triggers the swap. The ScaleChange handler is taken off the
            ' old visor before the field changes, otherwise the old visor would keep calling back.
            ' The new visor is then subscribed and the points are remapped at once under its
            ' scale. The value must be a Visor2DGoV or the cast throws InvalidCastException.
            If intParentVisor IsNot Value Then
                RemoveHandler intParentVisor.ScaleChange, AddressOf OnVisorScaleChanged
                intParentVisor = CType(Value, Visor2DGoV)
                AddHandler intParentVisor.ScaleChange, AddressOf OnVisorScaleChanged

                Call OnVisorScaleChanged(Me, New EventArgs())
            End If
        End Set
    End Property

    Public Overridable Property BindedObject() As Object Implements IObjectBinding.BindedObject
        Get
            Return ptrObject
        End Get
        Set(ByVal Value As Object)
            ' Only an IOutput is accepted; unlike Add(IOutput), this does not move the DataChanged
            ' subscription or refresh ArrayData, so the plotted points stay as they were until
            ' MannageDataChanged or Add runs.
            If TypeOf Value Is MidRange.IOutput Then
                ptrObject = CType(Value, MidRange.IOutput)
            Else
                Throw New Exception("Invalid Object")
            End If
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon Implements garviTor.IIconnable.Icon
        Get
            Return intIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            If Value IsNot Nothing Then intIcon = Value
        End Set
    End Property

    Public Property LineType() As TypeOfVisorLine Implements IGraphOfVisor.LineType
        Get
            Return intLineType
        End Get
        Set(ByVal Value As TypeOfVisorLine)
            ' Unchanged values return early; otherwise the visor repaints and listeners receive
            ' DataChanged.
            If intLineType = Value Then Exit Property
            intLineType = Value
            intParentVisor.Refresh()
            RaiseDataChanged(Me, New EventArgs)
        End Set
    End Property

    Public Property PointType() As GraphicUtilities.ETypeOfPoint Implements IGraphOfVisor.PointType
        Get
            Return intPointType
        End Get
        Set(ByVal Value As GraphicUtilities.ETypeOfPoint)
            If intPointType = Value Then Exit Property
            intPointType = Value
            intParentVisor.Refresh()
            RaiseDataChanged(Me, New EventArgs)
        End Set
    End Property

    Public Sub Refresh() Implements garviTor.IGraphics.Refresh
        intParentVisor.Refresh()
    End Sub

    Public Overridable Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Implements garviTor.IGraphics.Redraw
        ' The clip is narrowed to the visor's data rectangle for the paint and restored
        ' afterwards, so lines running past the plot area are cut at its edge.
        If intVisible Then
            Dim oldClip As Region = p.Graphics.Clip
            Dim newClip As New Region(intParentVisor.DataRectangle)
            p.Graphics.Clip = newClip
            For i As Int32 = 0 To intArrayLinesR.Count - 1
                If TypeOf intArrayLinesR(i) Is PointF Then
                    DrawValues(CType(intArrayLinesR(i), PointF), p.Graphics)
                ElseIf TypeOf intArrayLinesR(i) Is PointF() Then
                    ' Polylines of more than 201 points (upper bound above 200) are passed Solid
                    ' when auto-show is on and the line type is not points-only; for example a
                    ' 500-point line under SolidWithCalculatedPoints gets Solid, while under
                    ' OnlyCalculatedPoints it keeps its setting.
                    If CType(intArrayLinesR(i), Array).GetUpperBound(0) > 200 And intAutoShow And intLineType <> TypeOfVisorLine.OnlyCalculatedPoints _
                    Then
                        DrawValues(CType(intArrayLinesR(i), PointF()), p.Graphics, TypeOfVisorLine.Solid)
                    Else
                        DrawValues(CType(intArrayLinesR(i), PointF()), p.Graphics)
                    End If
                Else
                    ' Entries of any other type break into the debugger and are then skipped.
                    Debugger.Break()
                End If
            Next
            p.Graphics.Clip = oldClip
            oldClip.Dispose()
            newClip.Dispose()
        End If
    End Sub



    ''' <summary>
    ''' The style comes from the intLineType field; markers are pen width plus 4 wide, e.g. 5 for a
    ''' 1-pixel pen.
    ''' </summary>
    Protected Overloads Sub DrawValues(ByVal ArrP() As PointF, ByVal intgraph As Graphics, ByVal usedPen As Pen, ByVal LineType As TypeOfVisorLine)
        If intLineType = TypeOfVisorLine.Solid Then
            GraphicUtilities.DrawLines(intgraph, usedPen, ArrP)
        ElseIf intLineType = TypeOfVisorLine.SolidWithCalculatedPoints Then
            GraphicUtilities.DrawLines(intgraph, usedPen, ArrP, intPointType, usedPen.Width + 4)
        ElseIf intLineType = TypeOfVisorLine.OnlyCalculatedPoints Then
            GraphicUtilities.DrawPoints(intgraph, usedPen, ArrP, intPointType, usedPen.Width + 4)
        Else
            Debugger.Break()
        End If
    End Sub
    ''' <summary>
    ''' A lone point is always a 4-wide cross, whatever PointType is set.
    ''' </summary>
    Protected Overloads Sub DrawValues(ByVal P As PointF, ByVal intgraph As Graphics, ByVal usedPen As Pen)
        GraphicUtilities.DrawPoint(intgraph, usedPen, P, GraphicUtilities.ETypeOfPoint.Cross, 4)
    End Sub
    Protected Overloads Sub DrawValues(ByVal ArrP() As PointF, ByVal intgraph As Graphics, ByVal usedPen As Pen)
        DrawValues(ArrP, intgraph, usedPen, intLineType)
    End Sub

    ''' <summary>
    ''' Rebinds the graph to a new output. The previous object's DataChanged handler is removed
    ''' first, so only the current source triggers rebuilds; both lists and the scan flag are
    ''' cleared before the new data is stored and mapped. DataChanged is raised only when there was
    ''' data, but the handler is attached either way, so a source that gets data later is picked up
    ''' by MannageDataChanged.
    ''' </summary>
    Public Overridable Sub Add(ByVal o As MidRange.IOutput)
        If ptrObject IsNot Nothing Then RemoveHandler CType(ptrObject, IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
        ptrObject = o
        ArrayData.Clear()
        intArrayLinesR.Clear()
        wasScanned = False
        If (Not o.Data Is Nothing) Then
            ArrayData.Add(o.Data)
            Call UpdatePoints(o.Data)
            RaiseDataChanged(Me, New EventArgs)
        End If
        AddHandler CType(o, IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
    End Sub

    ''' <summary>
    ''' Adds the polyline unmapped to the drawn list and widens the scales with its coordinates. It
    ''' is not kept in ArrayData, so the next UpdatePoints() rebuild, as on a visor scale change,
    ''' drops it.
    ''' </summary>
    Public Overridable Sub Add(ByVal p() As PointF)
        Scan(p)
        intArrayLinesR.Add(p)
    End Sub

    ''' <summary>
    ''' Same rule as the array overload, for one point.
    ''' </summary>
    Public Overridable Sub Add(ByVal p As PointF)
        Scan(p)
        intArrayLinesR.Add(p)
    End Sub

    ''' <summary>
    ''' Rebuilds every screen entry from ArrayData; clearing first ensures nothing mapped under the
    ''' old scale survives.
    ''' </summary>
    Protected Overridable Sub UpdatePoints()
        Dim i As Int32
        intArrayLinesR.Clear()
        For i = 0 To ArrayData.Count - 1
            UpdatePoints(ArrayData(i))
        Next
    End Sub
    ''' <summary>
    ''' Routes one raw item by type; a lone PointC contributes only its real-part position, and the
    ''' imaginary mapping is computed but not stored.
    ''' </summary>
    Protected Overridable Sub UpdatePoints(ByVal o As Object)
        If TypeOf o Is Array Then
            UpdatePoints(CType(o, Array))
        ElseIf TypeOf o Is PointF Then
            Dim tmp As PointF
            If UpdatePoints(CType(o, PointF), tmp) Then
                intArrayLinesR.Add(tmp)
            End If
        ElseIf TypeOf o Is CYSANEX.Math.PointC Then
            Dim tmp As PointF
            Dim tmp2 As PointF
            If UpdatePoints(CType(o, CYSANEX.Math.PointC), tmp, tmp2) Then
                intArrayLinesR.Add(tmp)
            End If
        Else
            Debugger.Break()
        End If
    End Sub

    ''' <summary>
    ''' Maps an array of PointF or PointC values and splits it into polylines at points outside the
    ''' vertical band checked by CheckOverloads. Nested arrays recurse and each yields its own
    ''' entries. Avanzo holds the index of the last out-of-band point, and a run is emitted only
    ''' when at least one point lies after the previous break.
    ''' </summary>
    Protected Overridable Sub UpdatePoints(ByVal A As Array)
        Dim tmpEscP As PointF()
        Dim escP As PointF()
        Dim i As Int32
        Dim Avanzo As Int32
        Dim isAnArray As Boolean
        Dim TemporaryArrayPoints() As PointF

        For i = 0 To A.GetUpperBound(0)
            If TypeOf A(i) Is Array Then
                UpdatePoints(CType(A(i), Array))
                isAnArray = True
                Continue For
            End If
            If tmpEscP Is Nothing Then
                ' Sized once, on the first non-array element, to the full input length so that
                ' tmpEscP(i) lines up with A(i).
                ReDim tmpEscP(A.GetUpperBound(0))
                ReDim escP(A.GetUpperBound(0))
            End If

            If TypeOf A(i) Is CYSANEX.Math.PointC Then
                ' Only the real-part mapping goes into tmpEscP and so into the polylines; escP
                ' receives the imaginary mapping.
                UpdatePoints(CType(A(i), CYSANEX.Math.PointC), tmpEscP(i), escP(i))
            ElseIf TypeOf A(i) Is PointF Then
                UpdatePoints(CType(A(i), PointF), tmpEscP(i))
            Else
                Debugger.Break()
            End If

            ' A point beyond one and a half screen widths ends the walk, e.g. X above 600 for a
            ' 400-pixel width; that point is still included in the tail run below.
            If tmpEscP(i).X > 1.5 * intParentVisor.ScreenRectangle.Width Then Exit For
            ' The first point and points left of the screen's left edge never cause a split. When
            ' point i is out of band, it is moved onto the band edge in place, and the run since
            ' the last break is added: indices 0 to i-1 for the first run, otherwise Avanzo+1 to
            ' i-1. With upper bound 9 and breaks at 4 and 7, runs 0..3 and 5..6 are added here and
            ' 8..9 after the loop.
            If i > 0 AndAlso tmpEscP(i).X > intParentVisor.ScreenRectangle.Left Then
                If CheckOverloads(tmpEscP(i)) Then
                    If i - Avanzo > 1 Then
                        CorrectOverloads(tmpEscP(i), tmpEscP(i - 1))
                        If Avanzo = 0 Then
                            ReDim TemporaryArrayPoints(i - Avanzo - 1)
                            Array.Copy(tmpEscP, Avanzo, TemporaryArrayPoints, 0, i)
                        Else
                            ReDim TemporaryArrayPoints(i - 2 - Avanzo)
                            Array.Copy(tmpEscP, Avanzo + 1, TemporaryArrayPoints, 0, i - 1 - Avanzo)
                        End If
                        intArrayLinesR.Add(TemporaryArrayPoints)
                    End If
                    Avanzo = i
                End If
            End If
        Next

        ' After a full walk i equals the upper bound plus one; after an early stop it is the
        ' stopping index. Nothing more is added for an empty array (the loop leaves i at 0), for a
        ' stop at the first point, or when any element was an array.
        If i = 0 OrElse isAnArray Then Exit Sub
        ' With no break, a full walk adds the whole mapped array and an early stop adds points 0
        ' to i; otherwise the run after the last break is added if it holds at least one point.
        If Avanzo = 0 Then
            If i > A.GetUpperBound(0) Then
                intArrayLinesR.Add(tmpEscP)
            Else
                ReDim TemporaryArrayPoints(i)
                Array.Copy(tmpEscP, 0, TemporaryArrayPoints, 0, i + 1)
                intArrayLinesR.Add(TemporaryArrayPoints)
            End If
        ElseIf i - Avanzo > 1 Then
            ReDim TemporaryArrayPoints(i - 2 - Avanzo)
            Array.Copy(tmpEscP, Avanzo + 1, TemporaryArrayPoints, 0, i - 1 - Avanzo)
            intArrayLinesR.Add(TemporaryArrayPoints)
        End If
    End Sub

    ''' <summary>
    ''' On an exception it breaks into the debugger and returns the default False, leaving escP
    ''' unchanged.
    ''' </summary>
    Protected Overridable Function UpdatePoints(ByVal p As PointF, _
                                ByRef escP As PointF) As Boolean
        Try
            escP = intParentVisor.Coordinate(p)
            Return True
        Catch ex As Exception
            Debugger.Break()
        End Try

    End Function
    ''' <summary>
    ''' escP is sized to the input; an exception at any element stops the loop, breaks into the
    ''' debugger and returns False with the array partly filled.
    ''' </summary>
    Protected Overridable Function UpdatePoints(ByVal p() As PointF, _
                                        ByRef escP() As PointF) As Boolean
        Dim i As Int32
        Try
            ReDim escP(p.GetUpperBound(0))
            For i = 0 To p.GetUpperBound(0)
                escP(i) = intParentVisor.Coordinate(p(i))
            Next
            Return True
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Function

    ''' <summary>
    ''' Maps a complex point twice at its abscissa: escR at the real part, escI at the imaginary.
    ''' </summary>
    Protected Overridable Function UpdatePoints(ByVal p As CYSANEX.Math.PointC, _
                                ByRef escR As PointF, ByRef escI As PointF) As Boolean
        Try
            escR = intParentVisor.Coordinate(p.Abscissa, p.Real)
            escI = intParentVisor.Coordinate(p.Abscissa, p.Imaginary)
            Return True
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Function

    ''' <summary>
    ''' As above for each point, into arrays the caller has sized.
    ''' </summary>
    Protected Overridable Function UpdatePoints(ByVal p() As CYSANEX.Math.PointC, _
                                ByVal escR() As PointF, ByVal escI() As PointF) As Boolean
        For i As Int32 = 0 To p.GetUpperBound(0)
            UpdatePoints(p(i), escR(i), escI(i))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The flag Show also sets; the visor is repainted.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            intVisible = Value
            intParentVisor.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The band is from minus one screen height to twice the height; with a 300-pixel height, Y
    ''' below -300 or above 600 counts as out of band.
    ''' </summary>
    Protected Overridable Function CheckOverloads(ByVal p As PointF) As Boolean
        If p.Y > 2 * intParentVisor.ScreenRectangle.Height Then Return True
        If p.Y < -intParentVisor.ScreenRectangle.Height Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Horizontal counterpart: true when X lies right of the screen width or left of its left edge.
    ''' </summary>
    Protected Overridable Function CheckOverloads(ByVal x As Single) As Boolean
        If x > intParentVisor.ScreenRectangle.Width Then Return True
        If x < intParentVisor.ScreenRectangle.Left Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Clamps Y to the band edge it crossed and slides X back along the line from pPrevious, so the
    ''' point stays on the original segment. With height 300, pPrevious (100,200) and p (110,800)
    ''' give slope 60; Y becomes 600 and X becomes (600-200)/60+100, about 106.7. A vertical segment
    ''' yields an infinite Single slope, leaving X at pPrevious.X, and a zero slope only clamps Y.
    ''' </summary>
    Protected Overridable Sub CorrectOverloads(ByRef p As PointF, ByVal pPrevious As PointF)
        Dim Slope As Single = (p.Y - pPrevious.Y) / (p.X - pPrevious.X)
        If Slope <> 0 Then
            If p.Y > 2 * intParentVisor.ScreenRectangle.Height Then
                p.Y = 2 * intParentVisor.ScreenRectangle.Height
            ElseIf p.Y < -intParentVisor.ScreenRectangle.Height Then
                p.Y = -intParentVisor.ScreenRectangle.Height
            End If
            p.X = (p.Y - pPrevious.Y) / Slope + pPrevious.X
        Else
            If p.Y > 2 * intParentVisor.ScreenRectangle.Height Then
                p.Y = 2 * intParentVisor.ScreenRectangle.Height
            ElseIf p.Y < -intParentVisor.ScreenRectangle.Height Then
                p.Y = -intParentVisor.ScreenRectangle.Height
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the drawn entries are cleared; ArrayData stays, so the next scale change rebuilds them.
    ''' </summary>
    Public Overrides Sub Clear() Implements IGraphOfVisor.Clear
        intArrayLinesR.Clear()
    End Sub

    ''' <summary>
    ''' Feeds each raw coordinate in ArrayData to the scales' StorageMax once per data set;
    ''' wasScanned stops repeated ScaleX and ScaleY reads from rescanning.
    ''' </summary>
    Protected Overridable Sub Scan()
        Dim i As Int32
        If wasScanned Then Exit Sub

        For i = 0 To ArrayData.Count - 1
            ' Array entries are scanned element by element; other entries go by their type.
            If TypeOf ArrayData(i) Is Array Then
                Scan(CType(ArrayData(i), Array))
            Else
                Scan(ArrayData(i))
            End If
        Next
        wasScanned = True
    End Sub

    ''' <summary>
    ''' Items of any other type are ignored without notice.
    ''' </summary>
    Protected Overridable Sub Scan(ByVal o As Object)
        If TypeOf o Is PointF() Then
            Scan(CType(o, PointF()))
        ElseIf TypeOf o Is PointF Then
            Scan(CType(o, PointF))
        ElseIf TypeOf o Is CYSANEX.Math.PointC Then
            Scan(CType(o, CYSANEX.Math.PointC))
        ElseIf TypeOf o Is CYSANEX.Math.PointC() Then
            Scan(CType(o, CYSANEX.Math.PointC()))
        End If
    End Sub

    Protected Overridable Sub Scan(ByVal A As Array)
        Dim i As Int32
        For i = 0 To A.GetUpperBound(0)
            If TypeOf A(i) Is PointF() Then
                Scan(CType(A(i), PointF()))
            ElseIf TypeOf A(i) Is PointF Then
                Scan(CType(A(i), PointF))
            ElseIf TypeOf A(i) Is CYSANEX.Math.PointC Then
                Scan(CType(A(i), CYSANEX.Math.PointC))
            ElseIf TypeOf A(i) Is CYSANEX.Math.PointC() Then
                Scan(CType(A(i), CYSANEX.Math.PointC()))
            End If
        Next
    End Sub

    Protected Overridable Sub Scan(ByVal p As System.Drawing.PointF)
        intScaleY.StorageMax(p.Y)
        intScaleX.StorageMax(p.X)
    End Sub
    ''' <summary>
    ''' Only the real part reaches the Y scale, here and in the array overload below; imaginary
    ''' parts are never scanned.
    ''' </summary>
    Protected Overridable Sub Scan(ByVal C As CYSANEX.Math.PointC)
        intScaleY.StorageMax(CType(C.Real, Single))
        intScaleX.StorageMax(CType(C.Abscissa, Single))
    End Sub
    Protected Overridable Sub Scan(ByVal v() As CYSANEX.Math.PointC)
        Dim p As CYSANEX.Math.PointC
        For Each p In v
            intScaleY.StorageMax(CType(p.Real, Single))
            intScaleX.StorageMax(CType(p.Abscissa, Single))
        Next
    End Sub
    Protected Overridable Sub Scan(ByVal v() As PointF)
        Dim p As PointF

        For Each p In v
            intScaleY.StorageMax(p.Y)
            intScaleX.StorageMax(p.X)
        Next
    End Sub

    ''' <summary>
    ''' Replaces the raw data with the bound object's current Data, remaps it and notifies
    ''' listeners; the scan flag is reset so the scales pick up the new extents on their next read.
    ''' When ptrObject is Nothing or not an IOutput, an error message is sent instead.
    ''' </summary>
    Protected Overridable Sub MannageDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf ptrObject Is MidRange.IOutput Then
            wasScanned = False
            ArrayData.Clear()
            Dim tmpDATA As Object
            tmpDATA = ptrObject.Data
            ArrayData.Add(tmpDATA)
            intArrayLinesR.Clear()
            Call UpdatePoints(tmpDATA)
            RaiseDataChanged(Me, New EventArgs)
        Else
            Debugger.Break()
            OnSendMessage(Me, New garviTor.MessageEventArgs("Unsupported data Type", garviTor.MessageEventArgs.EMessageType.Err))
        End If
    End Sub

    ''' <summary>
    ''' Raw data is remapped under the new scale before the graph is flagged as modified.
    ''' </summary>
    Protected Overrides Sub OnVisorScaleChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdatePoints()

        intWasModified = True
    End Sub

    Public Overridable Function GetPreviewImage() As Image Implements IImageChange.GetPreviewImage
        ' The visor renders a 301 by 251 preview of this graph, which is also kept in intSnapShot.
        intSnapShot = CType(intParentVisor.GetPreviewImage(Me, New System.Drawing.Size(301, 251)), Bitmap)
        Return intSnapShot
    End Function


    Public Overridable Function Calc(ByVal s As Double) As CYSANEX.Math.ComplexUndefinied Implements CYSANEX.Math.ICalcSC.Calc
        ' A real-input calculator gets s directly, while a complex-only one gets s as s + 0i. With
        ' neither, it breaks into the debugger and returns the type's default value.
        If TypeOf ptrObject Is CYSANEX.Math.ICalcSC Then
            Return CType(ptrObject, CYSANEX.Math.ICalcSC).Calc(s)
        ElseIf TypeOf ptrObject Is CYSANEX.Math.ICalcU Then
            Dim Pt As CYSANEX.Math.ICalcU = CType(ptrObject, CYSANEX.Math.ICalcU)
            Return Pt.Calc(New CYSANEX.Math.ComplexUndefinied(s, 0))
        Else
            Debugger.Break()
        End If
    End Function

    Public Overridable Function Calc(ByVal s As CYSANEX.Math.ComplexUndefinied) As CYSANEX.Math.ComplexUndefinied Implements CYSANEX.Math.ICalcU.Calc
        ' A real-only calculator receives s.Real, so the imaginary part is dropped.
        If TypeOf ptrObject Is CYSANEX.Math.ICalcU Then
            Return CType(ptrObject, CYSANEX.Math.ICalcU).Calc(s)
        ElseIf TypeOf ptrObject Is CYSANEX.Math.ICalcSC Then
            Return CType(ptrObject, CYSANEX.Math.ICalcSC).Calc(s.Real)
        Else
            Debugger.Break()
        End If
    End Function
End Class
