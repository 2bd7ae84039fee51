' Plots complex-valued samples on a parent visor by projecting one chosen component (real,
' imaginary, module or angle) against each sample's abscissa into screen points. Data comes either
' from an IOutput source attached with Add, whose DataChanged event triggers a full rescale and
' rebuild, or from point arrays added directly. Scan grows the X and Y scale limits from the
' selected component, UpdatePoints turns data into screen PointF values and splits them into runs,
' and Redraw paints the stored runs. intArrayLinesR is the shared list of single points and point
' arrays that UpdatePoints fills and Redraw consumes. Changing Show or the visor scale rebuilds
' the screen points from the stored data.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports garviTor
Imports MidRange
Imports CYSANEX.Math

''' <summary>Summary of GraphOfVisor.
''' A Graph OF various data type inside a Visor
''' </summary>
Partial Public Class GraphOfVisorComplexS
    Inherits GraphOfVisorSimple
    Implements IComplex

    ''' <summary>
    ''' Selects which complex component is scanned and mapped to the Y axis; Module is the default
    ''' set in Initialize.
    ''' </summary>
    Protected intShow As EGraphShowOne

    Public Sub New(ByVal ParentVisor As IVisorBase, ByVal UsedPen As Pen, ByVal TypeOfComplexValue As IMidRange.SubGraphType)
        MyBase.New(ParentVisor, UsedPen, TypeOfComplexValue)
        ' Stored after the base constructor has run, so it overrides anything the base assigns
        ' during construction.
        Me.TypeOfSubGraph = TypeOfComplexValue
    End Sub

    Protected Overrides Sub Initialize(ByVal UsedPen As System.Drawing.Pen, ByVal ParentVisor As IVisorBase)
        intBriefDesc = "Graph Of Visor"
        intName = "GraphOfVisor"
        ' Flags are combined by addition, which matches a bitwise Or only while each flag is a
        ' distinct bit.
        intAutoScale = AutoScaleTypes.Y + AutoScaleTypes.X + AutoScaleTypes.ZoomY
        intShow = EGraphShowOne.Module
        intAutoShow = True
        intLineType = TypeOfVisorLine.Solid
        ' The icon is loaded from a manifest resource named GoV.ico that is looked up relative to
        ' this type's namespace.
        intIcon = New Icon(Me.GetType, "GoV.ico")
        MyBase.Initialize(UsedPen, ParentVisor)
    End Sub

    Public Overridable Property Show() As EGraphShowOne Implements IComplex.Show
        Get
            Return intShow
        End Get
        Set(ByVal Value As EGraphShowOne)
            ' An unchanged value returns early, which avoids recomputing every point and
            ' repainting the visor.
            If intShow = Value Then Exit Property
            intShow = Value
            UpdatePoints()
            intParentVisor.Refresh()
        End Set
    End Property

#Region "Draw"
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        Dim i As Integer
        If Not intVisible Then Exit Sub
        ' The current clip is saved so that it can be restored after drawing, because painting is
        ' limited to the visor's data rectangle.
        Dim ru As System.Drawing.Region = p.Graphics.Clip
        Using clipRegion As New System.Drawing.Region(intParentVisor.DataRectangle)
            p.Graphics.Clip = clipRegion
        End Using
        For i = 0 To intArrayLinesR.Count - 1
            If TypeOf (intArrayLinesR(i)) Is PointF Then
                DrawValues(CType(intArrayLinesR(i), System.Drawing.PointF), p.Graphics)
            ElseIf TypeOf (intArrayLinesR(i)) Is PointF() Then
                ' An array whose upper bound is above 200 (more than 201 points) is drawn as a
                ' plain solid line when AutoShow is on, unless the line type shows only calculated
                ' points. Smaller arrays use the current line type.
                If CType(intArrayLinesR(i), System.Array).GetUpperBound(0) > 200 And intAutoShow And intLineType <> TypeOfVisorLine.OnlyCalculatedPoints Then DrawValues(CType(intArrayLinesR(i), System.Drawing.PointF()), p.Graphics, TypeOfVisorLine.Solid) _
                    Else DrawValues(CType(intArrayLinesR(i), System.Drawing.PointF()), p.Graphics)
            Else
                ' Only PointF and PointF() entries are expected in intArrayLinesR; any other type
                ' stops in the debugger.
                System.Diagnostics.Debugger.Break()
            End If
        Next
        p.Graphics.Clip = ru
        ru.Dispose()
    End Sub

    Protected Overloads Sub DrawValues(ByVal ArrP() As System.Drawing.PointF, ByVal intgraph As System.Drawing.Graphics, ByVal pen As Pen, ByVal LineType As TypeOfVisorLine)
        If LineType = TypeOfVisorLine.Solid Then
            GraphicUtilities.DrawLines(intgraph, pen, ArrP)
        ElseIf LineType = TypeOfVisorLine.SolidWithCalculatedPoints Then
            ' Marker size is the pen width plus 4, so a 2-pixel pen draws 6-pixel markers on the
            ' calculated points.
            GraphicUtilities.DrawLines(intgraph, pen, ArrP, intPointType, pen.Width + 4)
        ElseIf LineType = TypeOfVisorLine.OnlyCalculatedPoints Then
            GraphicUtilities.DrawPoints(intgraph, pen, ArrP, intPointType, pen.Width + 4)
        Else
            Diagnostics.Debugger.Break()
        End If
    End Sub

    Protected Overloads Sub DrawValues(ByVal P As System.Drawing.PointF, ByVal intgraph As System.Drawing.Graphics, ByVal pen As Pen)
        GraphicUtilities.DrawPoint(intgraph, pen, P, GraphicUtilities.ETypeOfPoint.Cross, 4)
    End Sub


    Protected Overloads Sub DrawValues(ByVal ArrP() As System.Drawing.PointF, ByVal intgraph As System.Drawing.Graphics, ByVal pen As Pen)
        ' Uses the graph's current line type.
        DrawValues(ArrP, intgraph, pen, intLineType)
    End Sub

#End Region

    Public Overloads Sub Add(ByVal o As Midrange.IOutput)
        ' Riceve puntatore e dimensione per l'eventuale ridimensionamento
        ' Devo effettuare ricerca Max
        If Not ptrObject Is Nothing Then RemoveHandler CType(ptrObject, IDataChangeEvent).DataChanged, AddressOf Me.MannageDataChanged
        ' The previous source's DataChanged handler is removed first, so only one source can
        ' trigger rebuilds at a time.
        ptrObject = o
        ArrayData.Clear()
        ' A source with no data still gets subscribed, so points appear on its first DataChanged
        ' event.
        If Not o.Data Is Nothing Then
            ArrayData.Add(o.Data)
            UpdatePoints(o.Data)
            RaiseDataChanged(Me, New System.EventArgs())
        End If
        AddHandler CType(o, garviTor.IDataChangeEvent).DataChanged, AddressOf Me.MannageDataChanged

    End Sub
    Public Overloads Sub Add(ByVal p() As Drawing.PointF, ByVal ShowOption As EGraphShowOne)
        Scan(p)
        If ShowOption <> EGraphShowOne.UseCurrent Then intShow = ShowOption
        ' The points are stored as given, without the Coordinate mapping, so Redraw draws them as
        ' screen coordinates.
        intArrayLinesR.Add(p)
    End Sub
    Public Overloads Sub Add(ByVal p As Drawing.PointF, ByVal ShowOption As EGraphShowOne)
        Scan(p)
        If ShowOption <> EGraphShowOne.UseCurrent Then intShow = ShowOption
        intArrayLinesR.Add(p)
    End Sub
    Public Overloads Sub Add(ByVal p As System.Drawing.PointF)
        Me.Add(p, EGraphShowOne.UseCurrent)
    End Sub
    Public Overloads Sub Add(ByVal p() As System.Drawing.PointF)
        Me.Add(p, EGraphShowOne.UseCurrent)
    End Sub

#Region " Points and Matrix values "

    ''' <summary>
    ''' Maps the point at its abscissa and the component Show names; UseCurrent maps the real part.
    ''' </summary>
    Protected Overloads Function UpdatePoints(ByVal p As PointC, ByRef escP As PointF) As Boolean
        Select Case intShow
            Case EGraphShowOne.Imaginary
                escP = intParentVisor.Coordinate(p.Abscissa, p.Imaginary)
            Case EGraphShowOne.Module
                escP = intParentVisor.Coordinate(p.Abscissa, p.Module)
            Case EGraphShowOne.Angle
                escP = intParentVisor.Coordinate(p.Abscissa, p.Angle)
            Case Else
                escP = intParentVisor.Coordinate(p.Abscissa, p.Real)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' escP is written in place and needs at least as many elements as p. The caller's array
    ''' receives the mapped points.
    ''' </summary>
    Protected Overloads Function UpdatePoints(ByVal p() As PointC, ByVal escP() As PointF) As Boolean
        For i As Integer = 0 To p.GetUpperBound(0)
            UpdatePoints(p(i), escP(i))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sends the input to the matching overload by runtime type: arrays go to the array splitter,
    ''' and single points are mapped and added as one entry.
    ''' </summary>
    Protected Overrides Sub UpdatePoints(ByVal o As Object)
        If TypeOf (o) Is Array Then
            UpdatePoints(CType(o, Array))
        ElseIf TypeOf (o) Is PointF Then
            Dim np As PointF
            MyBase.UpdatePoints(CType(o, PointF), np)
            intArrayLinesR.Add(np)
        ElseIf TypeOf (o) Is PointC Then
            Dim np As PointF
            Me.UpdatePoints(CType(o, PointC), np)
            intArrayLinesR.Add(np)
        Else
            Diagnostics.Debugger.Break()
        End If
    End Sub


    ''' <summary>
    ''' Maps every element of A into np, limits each X to the range from minus one to two screen
    ''' widths, and cuts np into runs wherever CheckOverloads flags a point. Each run becomes its
    ''' own entry in intArrayLinesR. i holds the index of the last flagged point. The flagged point
    ''' itself goes into neither neighbouring run.
    ''' </summary>
    Protected Overrides Sub UpdatePoints(ByVal A As Array)
        Dim j As Integer
        Dim i As Integer
        Dim np(A.GetUpperBound(0)) As Drawing.PointF
        For j = 0 To A.GetUpperBound(0)
            If TypeOf (A(j)) Is PointF() Then
                ' A nested array is mapped into the whole of np, not only into element j.
                MyBase.UpdatePoints(CType(A(j), PointF()), np)
            ElseIf TypeOf (A(j)) Is PointC() Then 'Devo regolare nuovamente punto
                Me.UpdatePoints(CType(A(j), PointC()), np)
            ElseIf TypeOf (A(j)) Is PointC Then 'Devo regolare nuovamente punto
                Me.UpdatePoints(CType(A(j), PointC), np(j))
            ElseIf TypeOf (A(j)) Is PointF Then
                MyBase.UpdatePoints(CType(A(j), PointF), np(j))
            ElseIf TypeOf (A(j)) Is PointC Then
                Diagnostics.Debugger.Break()
            End If
            If np(j).X > 2 * Me.intParentVisor.ScreenRectangle.Width Then
                np(j).X = 2 * Me.intParentVisor.ScreenRectangle.Width
            ElseIf np(j).X < -Me.intParentVisor.ScreenRectangle.Width Then
                np(j).X = -Me.intParentVisor.ScreenRectangle.Width
            End If
            ' The first point and points at or left of the screen's left edge are never tested for
            ' a break.
            If (j > 0 AndAlso np(j).X > intParentVisor.ScreenRectangle.Left) Then
                If CheckOverloads(np(j)) Then
                    ' A break closes a run only if at least one point lies between it and the
                    ' previous break.
                    If j - i > 1 Then
                        CorrectOverloads(np(j), np(j - 1))

                        ' Cerco array più interno da aggiungere -> non ancora, devo aggiungere più endpoints
                        If i = 0 Then
                            Dim npi(j - i - 1) As Drawing.PointF
                            Array.Copy(np, i, npi, 0, j)
                            If Not npi Is Nothing Then Me.intArrayLinesR.Add(npi)
                        Else
                            Dim npi(j - 2 - i) As Drawing.PointF
                            Array.Copy(np, i + 1, npi, 0, j - 1 - i)
                            If Not npi Is Nothing Then Me.intArrayLinesR.Add(npi)
                        End If
                    End If
                    i = j
                End If
            End If
        Next
        ' After a completed For loop, j is one past the upper bound, so j stays 0 only when A is
        ' empty.
        If j = 0 Then ' Non ci sono punti percui aggiornare;
            Exit Sub
        End If
        ' When no break occurred, the whole mapped array becomes a single run.
        If i = 0 Then 'Non ho fatto ne aggiornamento di percorso ne incrociamento di overlapping.
            If j > A.GetUpperBound(0) Then
                Me.intArrayLinesR.Add(np)
            Else
                Dim npi(j) As Drawing.PointF ' Copio il nuovo buffer
                Array.Copy(np, 0, npi, 0, j + 1)
                Me.intArrayLinesR.Add(npi)
            End If
        Else
            ' The tail after the last break runs from i+1 to the last point. For 10 points with a
            ' last break at i=4, it copies five points, np(5..9).
            If j - i > 1 Then
                Dim npi(j - 2 - i) As Drawing.PointF
                Array.Copy(np, i + 1, npi, 0, j - 1 - i)
                Me.intArrayLinesR.Add(npi)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The abscissa always feeds the X scale. Only Real, Imaginary, Module or Angle feed the Y
    ''' scale, so any other Show value leaves the Y limits untouched.
    ''' </summary>
    Protected Overrides Sub Scan(ByVal pf As PointC)
        intScaleX.StorageMax(pf.Abscissa)
        If intShow = EGraphShowOne.Real Then
            intScaleY.StorageMax(pf.Real)
        ElseIf intShow = EGraphShowOne.Imaginary Then
            intScaleY.StorageMax(pf.Imaginary)
        ElseIf intShow = EGraphShowOne.Module Then
            intScaleY.StorageMax(pf.Module)
        ElseIf intShow = EGraphShowOne.Angle Then
            intScaleY.StorageMax(pf.Angle)
        End If
    End Sub
    Protected Overrides Sub Scan(ByVal v() As PointC)
        Dim ev As PointC
        For Each ev In v
            intScaleX.StorageMax(ev.Abscissa)
            If intShow = EGraphShowOne.Real Then
                intScaleY.StorageMax(ev.Real)
            ElseIf intShow = EGraphShowOne.Imaginary Then
                intScaleY.StorageMax(ev.Imaginary)
            ElseIf intShow = EGraphShowOne.Module Then
                intScaleY.StorageMax(ev.Module)
            ElseIf intShow = EGraphShowOne.Angle Then
                intScaleY.StorageMax(ev.Angle)
            End If
        Next
    End Sub

    Dim intIgnoreDataFlag As Boolean
    ''' <summary>
    ''' Rebuilds everything from the attached source: it resets both scales, rescans the data,
    ''' clears the screen runs and remaps them, then notifies listeners. intIgnoreDataFlag drops
    ''' DataChanged events that arrive while a rebuild is already running.
    ''' </summary>
    Protected Overrides Sub MannageDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If intIgnoreDataFlag Then Exit Sub
        intIgnoreDataFlag = True
        If TypeOf (ptrObject) Is Midrange.IOutput Then
            wasScanned = False
            If TypeOf (ptrObject.Data) Is Array Then
                ArrayData.Clear()
                ArrayData.Add(ptrObject.Data)
                ' Scales are reset before Scan, so the new limits come only from the current data
                ' and not from earlier maxima.
                CType(intScaleX, MidRange.ScaleBasic).Reset(False)
                CType(intScaleY, MidRange.ScaleBasic).Reset(False)
                Scan(ptrObject.Data)
                ' Old screen runs are cleared before UpdatePoints, otherwise the new runs would be
                ' added beside the stale ones.
                intArrayLinesR.Clear()
                UpdatePoints()
                RaiseDataChanged(Me, New System.EventArgs())
            Else
                Diagnostics.Debugger.Break()
            End If
        Else
            Diagnostics.Debugger.Break()
        End If
        intIgnoreDataFlag = False
    End Sub

    Dim intReentrancy2 As Boolean
    ''' <summary>
    ''' A scale change moves every screen point, so all runs are recomputed and the graph is marked
    ''' as modified. intReentrancy2 blocks nested calls during the recompute.
    ''' </summary>
    Protected Overrides Sub OnVisorScaleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If intReentrancy2 Then Exit Sub
        intReentrancy2 = True
        UpdatePoints()
        intWasModified = True
        intReentrancy2 = False
    End Sub

#End Region

End Class
