' Plots complex-valued data as two curves, one for the real part and one for the imaginary part,
' sharing the inherited X scale but each with its own Y scale. Data comes either from an IOutput
' source, whose DataChanged event triggers a full rebuild, or from direct Add calls. The Scan
' overloads feed the X, real-Y and imaginary-Y scales. UpdatePoints turns the stored ArrayData
' into the real and imaginary line lists, splitting curves at points CheckOverloads flags. Redraw
' draws those lists clipped to the data rectangle, with the base pen for real values and a second
' pen for imaginary ones.
Imports garviTor, CYSANEX.Math, CYSANEX.Math.Function, MidRange, System.ComponentModel, CYSANEX.Tools.Games.GoV, CYSANEX.Tools.Games, CYSANEX.TopLevel.Resourcing
Imports System.Drawing.Drawing2D, IMidRange, CYSANEX.Tools.Graphic

#Region "Graph Of Visor Complex"
<RealVariableIsMain(CType(-1, VariableMain))> Partial Public Class GraphOfVisorComplex

    Inherits GraphOfVisorSimple
    Implements IGraphOfVisorComplex
#Region "Data"
    ''' <summary>
    ''' Chooses which of the two line lists Redraw paints; None skips drawing altogether.
    ''' </summary>
    Protected intShow As EGraphShowMany
    ''' <summary>
    ''' Y scale fed only by imaginary values; real values go to the inherited intScaleY and all
    ''' abscissas to intScaleX.
    ''' </summary>
    Protected intScaleYI As BVScale
    ''' <summary>
    ''' Pen for imaginary curves; it is the caller's Pen2 object itself, so SecondColor changes that
    ''' object.
    ''' </summary>
    Protected intPenI As Pen
    ''' <summary>
    ''' Imaginary counterpart of intArrayLinesR: each item is either a single PointF or a PointF()
    ''' segment, the only two kinds Redraw draws.
    ''' </summary>
    Protected intArrayLinesI As garviTor.BVArrayList
#End Region

#Region "New"
    ''' <summary>
    ''' Pen1 goes to the base class as the real-value pen; intPenI is assigned only after MyBase.New
    ''' returns, so nothing running inside the base constructor can use it.
    ''' </summary>
    Sub New(ByVal ParentVisor As IVisorBase, ByVal Pen1 As Pen, ByVal Pen2 As Pen, ByVal TypeOfComplexValue As IMidRange.SubGraphType)
        MyBase.New(ParentVisor, Pen1, TypeOfComplexValue)
        TypeOfSubGraph = TypeOfComplexValue
        intPenI = Pen2
    End Sub
#End Region

#Region "Initialize Override"
    Protected Overrides Sub Initialize(ByVal UsedPen As Pen, ByVal ParentVisor As IVisorBase)
        intBriefDesc = "Graph Of Visor"
        intName = "GraphOfVisor"
        intAutoScale = AutoScaleTypes.CenterScaleX + AutoScaleTypes.StorageExpand
        intShow = EGraphShowMany.Both
        intAutoShow = True
        intLineType = TypeOfVisorLine.Solid
        'Leggi icona dagli Embedded Resources.
        intIcon = New Icon(Me.GetType, "GoV.ico")
        ' The imaginary list and scale are created before MyBase.Initialize is called, so they
        ' already exist while the base setup runs.
        intArrayLinesI = New garviTor.BVArrayList
        intScaleYI = New BVScale
        intScaleYI.AllowScreenInversion = True

        MyBase.Initialize(UsedPen, ParentVisor)
    End Sub
#End Region

#Region "Proprieta'" 'Class Interface Implementation

#Region "ScaleYI"
    Public ReadOnly Property ScaleYI() As IMidRange.IScale Implements IGraphOfVisorComplex.ScaleYI

        Get
            ' Scan runs on every read, so the scale is updated before it is returned.
            Scan()
            Return intScaleYI
        End Get
    End Property
#End Region

#Region "ImaginaryLines"
    Public ReadOnly Property ImaginaryLines() As Object() Implements IGraphOfVisorComplex.ImaginaryLines
        Get
            ' Returns a new array holding the list's items, each a PointF or a PointF() segment.
            Return intArrayLinesI.ToArray

        End Get
    End Property

#End Region

#Region "Show"
    <Category("Behaviour")> Public Property Show() As EGraphShowMany
        Get
            Return intShow
        End Get
        Set(ByVal Value As EGraphShowMany)
            intShow = Value
            intParentVisor.Refresh()
        End Set
    End Property
#End Region

#Region "SecondColor"
    <Category("Appearance")> Public Property SecondColor() As Color
        Get
            Return intPenI.Color
        End Get
        Set(ByVal Value As Color)
            intPenI.Color = Value
            intParentVisor.Refresh()
            ' Unlike Show, a colour change also raises DataChanged, not only a repaint.
            RaiseDataChanged(Me, New EventArgs)
        End Set
    End Property
#End Region

#End Region

#Region "Redraw"

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        If intShow <> EGraphShowMany.None Then
            With p
                ' The caller's clip is saved and put back after drawing, then the saved Region is
                ' disposed.
                Dim rg As Region = .Graphics.Clip
                .Graphics.SetClip(intParentVisor.DataRectangle)
                If intShow = EGraphShowMany.Real OrElse intShow = EGraphShowMany.Both Then
                    For k As Integer = 0 To intArrayLinesR.Count - 1
                        If TypeOf intArrayLinesR(k) Is PointF Then
                            DrawValues(CType(intArrayLinesR(k), PointF), p.Graphics)
                        ElseIf TypeOf intArrayLinesR(k) Is PointF() Then
                            ' Segments with more than 201 points (upper bound above 200) are drawn
                            ' as plain lines when intAutoShow is on, so a 300-point segment set to
                            ' SolidWithCalculatedPoints gets no point markers;
                            ' OnlyCalculatedPoints is never overridden.
                            If CType(intArrayLinesR(k), Array).GetUpperBound(0) > 200 And intAutoShow And intLineType <> TypeOfVisorLine.OnlyCalculatedPoints Then
                                DrawValues(CType(intArrayLinesR(k), PointF()), p.Graphics, TypeOfVisorLine.Solid)
                            Else
                                DrawValues(CType(intArrayLinesR(k), PointF()), p.Graphics)
                            End If
                        Else
                            ' Items that are neither PointF nor PointF() are not drawn and break
                            ' into the debugger.
                            System.Diagnostics.Debugger.Break()
                        End If
                    Next
                End If
                If intShow = EGraphShowMany.Imaginary OrElse intShow = EGraphShowMany.Both Then
                    For k As Integer = 0 To intArrayLinesI.Count - 1
                        If TypeOf intArrayLinesI(k) Is PointF Then
                            ' Same dispatch as the real loop above, but every call passes intPenI
                            ' so imaginary curves use the second pen.
                            DrawValues(CType(intArrayLinesI(k), PointF), p.Graphics, intPenI)
                        ElseIf TypeOf intArrayLinesI(k) Is PointF() Then
                            If CType(intArrayLinesI(k), Array).GetUpperBound(0) > 200 And intAutoShow And intLineType <> TypeOfVisorLine.OnlyCalculatedPoints Then
                                DrawValues(CType(intArrayLinesI(k), PointF()), p.Graphics, intPenI, TypeOfVisorLine.Solid)
                            Else
                                DrawValues(CType(intArrayLinesI(k), PointF()), p.Graphics, intPenI)
                            End If
                        Else
                            System.Diagnostics.Debugger.Break()
                        End If
                    Next

                End If
                .Graphics.Clip = rg
                rg.Dispose()
            End With
        End If
    End Sub
#End Region

#Region "DrawValues"

    ''' <summary>
    ''' Point markers are sized pen.Width + 4, so a 2-pixel pen gives 6-pixel markers; any other
    ''' line type breaks into the debugger and draws nothing.
    ''' </summary>
    Protected Overloads Sub DrawValues(ByVal ArrP As PointF(), ByVal intgraph As Graphics, ByVal pen As Pen, ByVal LineType As TypeOfVisorLine)
        If LineType = TypeOfVisorLine.Solid Then
            GraphicUtilities.DrawLines(intgraph, pen, ArrP)

        ElseIf LineType = TypeOfVisorLine.SolidWithCalculatedPoints Then
            GraphicUtilities.DrawLines(intgraph, pen, ArrP, intPointType, pen.Width + 4)
        ElseIf LineType = TypeOfVisorLine.OnlyCalculatedPoints Then
            GraphicUtilities.DrawPoints(intgraph, pen, ArrP, intPointType, pen.Width + 4)
        Else
            System.Diagnostics.Debugger.Break()
        End If
    End Sub
    Protected Overloads Sub DrawValues(ByVal P As PointF, ByVal intgraph As Graphics, ByVal pen As Pen)
        ' A lone point is always a cross of size 4, whatever the line type.
        GraphicUtilities.DrawPoint(intgraph, pen, P, GraphicUtilities.ETypeOfPoint.Cross, 4)
    End Sub
    Protected Overloads Sub DrawValues(ByVal ArrP As PointF(), ByVal intgraph As Graphics, ByVal pen As Pen)
        ' Uses the graph's configured line type; Redraw calls the four-argument form directly when
        ' it forces Solid.
        DrawValues(ArrP, intgraph, pen, intLineType)
    End Sub

#End Region

#Region "Add"
    ''' <summary>
    ''' Only one source is followed at a time, so the handler is detached from the previous one
    ''' first. o must implement IDataChangeEvent or the cast fails. If o.Data is Nothing, ArrayData
    ''' stays empty and the line lists are left as they were, but the handler is still attached.
    ''' </summary>
    Public Overloads Sub Add(ByVal o As IOutput)
        If Not ptrObject Is Nothing Then
            RemoveHandler CType(ptrObject, garviTor.IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
        End If
        ptrObject = o
        ArrayData.Clear()

        If Not o.Data Is Nothing Then
            ArrayData.Add(o.Data)
            Scan(o.Data)
            UpdatePoints()
            RaiseDataChanged(Me, New EventArgs)
        End If

        AddHandler CType(o, garviTor.IDataChangeEvent).DataChanged, AddressOf MannageDataChanged
    End Sub
    ''' <summary>
    ''' Points added here go only into the line lists, not into ArrayData. The next parameterless
    ''' UpdatePoints, for example after a scale change, clears them. No repaint or event follows.
    ''' </summary>
    Public Overloads Sub Add(ByVal p As PointF(), ByVal Real As Boolean)
        Scan(p, Real)
        If Real Then
            intArrayLinesR.Add(p)
        Else
            intArrayLinesI.Add(p)
        End If

    End Sub
    Public Overloads Sub Add(ByVal p As PointF, ByVal Real As Boolean)
        Scan(p, Real)
        If Real Then
            intArrayLinesR.Add(p)
        Else
            intArrayLinesI.Add(p)
        End If

    End Sub
    ''' <summary>
    ''' The single-argument overloads treat the data as real.
    ''' </summary>
    Public Overloads Sub Add(ByVal p As PointF)
        Add(p, True)
    End Sub
    Public Overloads Sub Add(ByVal p As PointF())
        Add(p, True)
    End Sub
#End Region

#Region "Update Points"

    ''' <summary>
    ''' Rebuilds both lists only from ArrayData; each entry must be a System.Array or the cast
    ''' throws.
    ''' </summary>
    Protected Overloads Overrides Sub UpdatePoints()
        intArrayLinesR.Clear()
        intArrayLinesI.Clear()
        For k As Integer = 0 To ArrayData.Count - 1
            UpdatePoints(CType(ArrayData(k), System.Array))
        Next
    End Sub
    Protected Overloads Overrides Sub UpdatePoints(ByVal o As Object)
        Dim p As PointF
        Dim pH As PointF
        If TypeOf o Is System.Array Then
            UpdatePoints(CType(o, System.Array))
        ElseIf TypeOf o Is PointF Then
            ' For a PointF the inherited overload fills p. For a PointC, pH receives the real
            ' point and p the imaginary one.
            UpdatePoints(CType(o, PointF), p)
            intArrayLinesR.Add(p)
        ElseIf TypeOf o Is PointC Then
            UpdatePoints(CType(o, PointC), pH, p)
            intArrayLinesR.Add(pH)
            intArrayLinesI.Add(p)
        Else
            System.Diagnostics.Debugger.Break()
        End If
    End Sub
    Protected Overloads Overrides Sub UpdatePoints(ByVal A As System.Array)
        Dim i As Integer
        Dim Heights As PointF()
        Dim RealPrevIndex As Integer
        Dim ImgPrevIndex As Integer
        Dim HasImg As Boolean
        Dim pR As PointF()
        Dim pI As PointF()
        ' One slot per element of A; pI stays all zero when the data is real only.
        ReDim pR(A.GetUpperBound(0)), pI(A.GetUpperBound(0))
        For i = 0 To A.GetUpperBound(0)
            If TypeOf A(i) Is PointF() Then
                UpdatePoints(CType(A(i), PointF()), pR)
            ElseIf TypeOf A(i) Is PointC() Then
                UpdatePoints(CType(A(i), PointC()), pR, pI)
                HasImg = True
            ElseIf TypeOf A(i) Is PointC Then
                UpdatePoints(CType(A(i), PointC), pR(i), pI(i))
                HasImg = True
            ElseIf TypeOf A(i) Is PointF Then
                UpdatePoints(CType(A(i), PointF), pR(i))
            ElseIf TypeOf A(i) Is PointC Then
                System.Diagnostics.Debugger.Break()
            End If

            ' Processing stops at the first point past the screen width, which relies on X
            ' increasing along A.
            If pR(i).X > intParentVisor.ScreenRectangle.Width Then
                Exit For
            ElseIf i > 0 AndAlso pR(i).X > intParentVisor.ScreenRectangle.Left Then
                ' A flagged point ends a segment. It is corrected against its predecessor, then
                ' the points since the previous flag, exclusive, are copied out. For example, with
                ' RealPrevIndex 3 and i 7, Heights is pR(4..6). Index 0 is never tested, so the
                ' first split, at i 5, copies pR(0..4). Two flags in a row (i - RealPrevIndex = 1)
                ' produce no segment.
                If CheckOverloads(pR(i)) Then
                    If i - RealPrevIndex > 1 Then
                        CorrectOverloads(pR(i), pR(i - 1))
                        If RealPrevIndex = 0 Then
                            ReDim Heights(i - RealPrevIndex - 1)
                            Array.Copy(pR, RealPrevIndex, Heights, 0, i)

                        Else
                            ReDim Heights(i - 2 - RealPrevIndex)
                            Array.Copy(pR, RealPrevIndex + 1, Heights, 0, i - 1 - RealPrevIndex)
                        End If
                        If Not Heights Is Nothing Then
                            intArrayLinesR.Add(Heights)
                        End If
                    End If
                    RealPrevIndex = i
                End If
                ' Imaginary values are split the same way with their own index; this also runs on
                ' the zeroed pI when only real data is present.
                If CheckOverloads(pI(i)) Then
                    If i - ImgPrevIndex > 1 Then
                        CorrectOverloads(pI(i), pI(i - 1))
                        If ImgPrevIndex = 0 Then
                            ReDim Heights(i - ImgPrevIndex - 1)
                            Array.Copy(pI, ImgPrevIndex, Heights, 0, i)

                        Else
                            ReDim Heights(i - 2 - ImgPrevIndex)
                            Array.Copy(pI, ImgPrevIndex + 1, Heights, 0, i - 1 - ImgPrevIndex)
                        End If
                        If Not Heights Is Nothing Then
                            intArrayLinesI.Add(Heights)
                        End If
                    End If
                    ImgPrevIndex = i
                End If

            End If
        Next i
        ' After the loop, i is the upper bound + 1 if every element was processed, or else the
        ' index where Exit For fired. i = 0 means A was empty or its first point lay past the
        ' right edge, so nothing is added.
        If i = 0 Then
        Else
            ' Without any split, a complete pass adds pR whole. An early exit at, say, i 40 copies
            ' pR(0..40), 41 points, including the first one past the edge.
            If RealPrevIndex = 0 Then
                If i > A.GetUpperBound(0) Then
                    intArrayLinesR.Add(pR)
                Else
                    ReDim Heights(i)
                    Array.Copy(pR, 0, Heights, 0, i + 1)
                    intArrayLinesR.Add(Heights)
                End If
            Else
                ' Tail after the last split: with 10 elements, a complete pass (i 10) and
                ' RealPrevIndex 6, pR(7..9) is added.
                If i - RealPrevIndex > 1 Then

                    ReDim Heights(i - 2 - RealPrevIndex)
                    Array.Copy(pR, RealPrevIndex + 1, Heights, 0, i - 1 - RealPrevIndex)
                    intArrayLinesR.Add(Heights)
                End If
            End If
            ' An imaginary tail is produced only when some PointC data was seen.
            If Not HasImg Then
            ElseIf ImgPrevIndex = 0 Then
                If i > A.GetUpperBound(0) Then
                    intArrayLinesI.Add(pI)
                Else
                    ReDim Heights(i)
                    Array.Copy(pI, 0, Heights, 0, i + 1)
                    intArrayLinesI.Add(Heights)
                End If
            Else
                If i - ImgPrevIndex > 1 Then

                    ReDim Heights(i - 2 - ImgPrevIndex)
                    Array.Copy(pI, ImgPrevIndex + 1, Heights, 0, i - 1 - ImgPrevIndex)
                    intArrayLinesI.Add(Heights)
                End If
            End If
        End If

    End Sub

#End Region

#Region "Clear"

    ''' <summary>
    ''' Only the drawn lists are emptied; ArrayData is kept, so the next UpdatePoints brings the
    ''' lines back from the stored data.
    ''' </summary>
    Public Overrides Sub Clear()
        intArrayLinesR.Clear()
        intArrayLinesI.Clear()
    End Sub
    Public Overloads Sub Clear(ByVal Real As Boolean)
        If Real Then
            intArrayLinesR.Clear()
        Else
            intArrayLinesI.Clear()
        End If
    End Sub
#End Region

#Region "Scan"
    Protected Overrides Sub Scan(ByVal o As Object)
        If TypeOf o Is PointF() Then
            Scan(CType(o, PointF()))
        ElseIf TypeOf o Is PointF Then
            ' A bare PointF counts as real; element types not listed are ignored without any
            ' break.
            Scan(CType(o, PointF), True)
        ElseIf TypeOf o Is PointC Then
            Scan(CType(o, PointC))
        ElseIf TypeOf o Is PointC() Then
            Scan(CType(o, PointC()))
        End If

    End Sub
    ''' <summary>
    ''' Walks nested arrays element by element; unlike UpdatePoints, unknown element types are
    ''' skipped silently.
    ''' </summary>
    Protected Overrides Sub Scan(ByVal A As System.Array)
        Dim i As Integer
        For i = 0 To A.GetUpperBound(0)
            If TypeOf A(i) Is PointF() Then
                Scan(CType(A(i), PointF()))
            ElseIf TypeOf A(i) Is PointF Then
                Scan(CType(A(i), PointF), True)
            ElseIf TypeOf A(i) Is PointC Then
                Scan(CType(A(i), PointC))
            ElseIf TypeOf A(i) Is PointC() Then
                Scan(CType(A(i), PointC()))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Y goes to the real or imaginary scale as chosen, while X always goes to the shared scale.
    ''' </summary>
    Protected Overloads Sub Scan(ByVal p As PointF, ByVal Real As Boolean)
        If Real Then
            intScaleY.StorageMax(p.Y)
        Else
            intScaleYI.StorageMax(p.Y)
        End If
        intScaleX.StorageMax(p.X)
    End Sub

    ''' <summary>
    ''' A PointC feeds all three scales: Real to intScaleY, Imaginary to intScaleYI, Abscissa to
    ''' intScaleX.
    ''' </summary>
    Protected Overrides Sub Scan(ByVal C As PointC)
        intScaleY.StorageMax(C.Real)
        intScaleYI.StorageMax(C.Imaginary)
        intScaleX.StorageMax(C.Abscissa)
    End Sub
    Protected Overrides Sub Scan(ByVal v() As CYSANEX.Math.PointC)
        For Each C As PointC In v
            intScaleX.StorageMax(C.Abscissa)
            intScaleYI.StorageMax(C.Imaginary)
            intScaleY.StorageMax(C.Real)
        Next
    End Sub
    Protected Overloads Sub Scan(ByVal v() As PointF, ByVal Real As Boolean)
        If Real Then
            For Each Pi As PointF In v
                intScaleY.StorageMax(Pi.Y)
                intScaleX.StorageMax(Pi.X)
            Next
        Else
            For Each Pi As PointF In v
                intScaleYI.StorageMax(Pi.Y)
                intScaleX.StorageMax(Pi.X)
            Next
        End If
    End Sub
#End Region

#Region "MannageDataChanged"
    ''' <summary>
    ''' Rebuild order on a source change: replace ArrayData, reset the three scales, rescan the new
    ''' data, then recompute the line lists and raise DataChanged. A source whose Data is not an
    ''' array only breaks into the debugger and changes nothing else.
    ''' </summary>
    Protected Overrides Sub MannageDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If TypeOf ptrObject Is IOutput Then
            wasScanned = False
            If TypeOf CType(ptrObject, IOutput).Data Is System.Array Then
                ArrayData.Clear()
                ArrayData.Add(CType(ptrObject, IOutput).Data)
                ' Reset before rescanning, so ranges taken from the previous data do not carry
                ' over.
                intScaleX.Reset(False)
                intScaleYI.Reset(False)
                intScaleY.Reset(False)
                Scan(CType(ptrObject, IOutput).Data)
                intArrayLinesR.Clear() : intArrayLinesI.Clear()
                UpdatePoints()
                RaiseDataChanged(Me, New EventArgs)
            Else
                System.Diagnostics.Debugger.Break()
            End If
        Else
            System.Diagnostics.Debugger.Break()
        End If
    End Sub
#End Region

#Region "OnVisorScaleChanged"
    Protected Overrides Sub OnVisorScaleChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        ' The point lists are rebuilt from ArrayData whenever the visor's scale changes, and
        ' intWasModified records that they changed.
        UpdatePoints()
        intWasModified = True
    End Sub

#End Region

End Class
#End Region
