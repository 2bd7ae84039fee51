' Draws XY plots inside a render control: two axis frames hold the X and Y data ranges and convert
' between data values and pixels, and intArrGoV holds the graphs, each bound to an IOutput. Range
' setters, Zoom and Pan all end by calling Reset(max, min) on one or both frames, clearing
' wasRedrawed, raising ScaleChange and calling Refresh. Painting runs through Redraw: a resize
' flagged by OnResize is applied first through DoResize, then the background, the axes and the
' graphs are drawn in that order. Sizing is either taken from the render control (Control mode) or
' set from outside through ScreenRectangle, Width or Height, which switch to External mode. Each
' graph's DataChanged event goes to OnDataChanged, which can refit both axes to the data before
' the control repaints.
Option Explicit On
Option Strict On
Imports MidRange
Imports IMidRange

''' <summary>
'''   Represent a Visor XY GraphicsObjects
'''    Are objects of this class also which lets the management of XY Graphic Objects.
''' </summary>

Partial Public Class VisorXY
    Inherits Visor2DGoV
    Implements IVisorDataRanges

    ''' <summary>
    ''' X axis frame: holds the X range (Min, Max, GetDY, Offset) and does the X conversions. Every
    ''' X range change goes through its Reset, which takes the maximum first and the minimum second.
    ''' </summary>
    Protected WithEvents intFrameCalcX As FrameAxisXYFull
    ''' <summary>
    ''' Y axis frame. Its AutoScale flag is the one the visor-wide AutoScale property reads and
    ''' writes.
    ''' </summary>
    Protected WithEvents intFrameCalcY As FrameAxisXYFull
    ''' <summary>
    ''' Graph that Add fills when no new graph is asked for. It is Nothing after Remove by index or
    ''' by output and after ClearAll, and it is moved by both GetPreviewImage overloads that draw
    ''' graphs.
    ''' </summary>
    Protected Shadows intCurrentGoV As GraphOfVisorSimple
    ''' <summary>
    ''' Step used by the one-argument Pan.
    ''' </summary>
    Protected intPanPercentage As Single

    Public Sub New()
        MyBase.New()
        ' DoResize sizes the borders and the buffer from the render control in Control mode and
        ' clears wasResized. EngineState is set to Running only afterwards, since Redraw draws
        ' nothing in any other state.
        wasResized = True
        DoResize()
        EngineState = EEngineState.Running
    End Sub

    Public Sub New(ByVal ControlRender As Control)
        MyBase.New(ControlRender)
        ' Same steps as the parameterless constructor, with the render control handed to the base.
        wasResized = True
        DoResize()
        EngineState = EEngineState.Running
    End Sub


    ''' <summary>
    ''' Builds the two axes over the visor's screen; Pan steps 10 % of the view.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        intFrameCalcX = New FrameAxisXYFull(intBorders.ScreenRectangle, BVArrayColor)
        intFrameCalcY = New FrameAxisXYFull(intBorders.ScreenRectangle, BVArrayColor)
        ' Both frames are built the same way; this flag is the only thing that makes the second
        ' one the vertical axis.
        intFrameCalcY.IsHorizontal = False
        intPanPercentage = 10
    End Sub

    ''' <summary>
    ''' After intBorders changed: a buffer of the new size, and both axes on the new borders.
    ''' </summary>
    Protected Sub ResizeFromScreen()
        ' The buffer is replaced, so an image returned earlier by GetPreviewImage() is the old
        ' buffer and no longer the one being drawn.
        intBmp = New Bitmap(intBorders.ScreenRectangle.Width, intBorders.ScreenRectangle.Height)
        intGraph = Graphics.FromImage(intBmp)
        ' Both frames are given the same intBorders object.
        intFrameCalcX.FrameBorders = intBorders
        intFrameCalcY.FrameBorders = intBorders
    End Sub

#Region " Properties  "

    <ComponentModel.Browsable(False)> Public Property AxisXVerticalLabelAlignment() As garviTor.EVAlignment
        Get
            Return intFrameCalcX.VerticalLabelAlignment
        End Get
        Set(ByVal Value As garviTor.EVAlignment)
            ' Same pattern in all four alignment setters: an unchanged value returns without a
            ' repaint; otherwise wasRedrawed is cleared so the next paint redraws the axes.
            If intFrameCalcX.VerticalLabelAlignment = Value Then Exit Property
            intFrameCalcX.VerticalLabelAlignment = Value
            wasRedrawed = False
            Refresh()
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Property AxisXHorizontalLabelAlignment() As garviTor.EHAlignment
        Get
            Return intFrameCalcX.HorizontalLabelAlignment
        End Get
        Set(ByVal Value As garviTor.EHAlignment)
            If intFrameCalcX.HorizontalLabelAlignment = Value Then Exit Property
            intFrameCalcX.HorizontalLabelAlignment = Value
            wasRedrawed = False
            Refresh()
        End Set
    End Property
    <ComponentModel.Browsable(False)> Public Property AxisYVerticalLabelAlignment() As garviTor.EVAlignment
        Get
            Return intFrameCalcY.VerticalLabelAlignment
        End Get
        Set(ByVal Value As garviTor.EVAlignment)
            If intFrameCalcY.VerticalLabelAlignment = Value Then Exit Property
            intFrameCalcY.VerticalLabelAlignment = Value
            wasRedrawed = False
            Refresh()
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Property AxisYHorizontalLabelAlignment() As garviTor.EHAlignment
        Get
            Return intFrameCalcY.HorizontalLabelAlignment
        End Get
        Set(ByVal Value As garviTor.EHAlignment)
            If intFrameCalcY.HorizontalLabelAlignment = Value Then Exit Property
            intFrameCalcY.HorizontalLabelAlignment = Value
            wasRedrawed = False
            Refresh()
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides ReadOnly Property DataRectangle() As Rectangle
        Get
            ' Data area inside the screen rectangle; the mouse handlers react only to points
            ' inside it.
            Return intBorders.DataRectangle
        End Get
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property ScreenRectangle() As Rectangle
        Get
            Return intBorders.ScreenRectangle
        End Get
        Set(ByVal Rect As Rectangle)
            ' Set before the equality check, so assigning even the current rectangle switches to
            ' External mode, after which DoResize and OnResize ignore size changes of the render
            ' control.
            intResizeManaged = EResizeManaged.External
            If intBorders.ScreenRectangle = Rect Then Exit Property
            intBorders.ScreenRectangle = Rect
            ResizeFromScreen()
            wasRedrawed = False
            Refresh()
            RaiseScaleChange(Me, New EventArgs)

        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Property Height() As Integer
        Get
            Return intBorders.Height
        End Get
        Set(ByVal H As Integer)
            ' Same External switch as ScreenRectangle, placed before the check for an unchanged
            ' value.
            intResizeManaged = EResizeManaged.External
            If intBorders.Height = H Then Exit Property
            intBorders.Height = H
            ResizeFromScreen()
            wasRedrawed = False
            Refresh()
            RaiseScaleChange(Me, New EventArgs)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Property Width() As Integer
        Get
            Return intBorders.Width
        End Get
        Set(ByVal Wd As Integer)
            intResizeManaged = EResizeManaged.External
            If intBorders.Width = Wd Then Exit Property
            intBorders.Width = Wd
            ResizeFromScreen()
            wasRedrawed = False
            Refresh()
            RaiseScaleChange(Me, New EventArgs)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Property Size() As System.Drawing.Size
        Get
            Return intBorders.Size
        End Get
        Set(ByVal NewSize As System.Drawing.Size)
            ' Unlike ScreenRectangle, Width and Height, this setter leaves intResizeManaged as it
            ' is, so a Control-managed visor keeps following its control. GetPreviewImage(GoV,
            ' size) switches size and restores it through this property.
            If intBorders.Size = NewSize Then Exit Property
            intBorders.Size = NewSize
            ResizeFromScreen()
            wasRedrawed = False
            Refresh()
            RaiseScaleChange(Me, New EventArgs)
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overloads Property IsSimetrical() As Boolean
        Get
            Return intIsSimetrical
        End Get
        Set(ByVal Value As Boolean)
            ' Without a render control the value is not stored. DoResize passes intIsSimetrical on
            ' to intBorders only in Control mode.
            If intRenderCtl Is Nothing Then Exit Property
            intIsSimetrical = Value
            DoResize()
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    <ComponentModel.Description("Use AutoScale for all graphs")> _
    <ComponentModel.Category("Scale")> Public Overrides Property AutoScale() As Boolean
        Get
            ' Only the Y frame's flag stands for the whole visor; OnDataChanged reads it to decide
            ' on a full ToFit of both axes.
            Return intFrameCalcY.AutoScale
        End Get
        Set(ByVal Value As Boolean)
            ' No Refresh here, so the new mode takes effect on the next repaint or data change.
            intFrameCalcY.AutoScale = Value
            wasRedrawed = False
        End Set
    End Property

    <ComponentModel.Category("Scale")> _
    <ComponentModel.Description("Area showed at the Visor")> _
    Public ReadOnly Property VisorArea() As CYSANEX.Math.Areaf
        Get
            ' A new Areaf is built from both current ranges on every read.
            Return New CYSANEX.Math.Areaf(intFrameCalcX.Range, intFrameCalcY.Range)
        End Get
    End Property

#Region "X and Y Range  "
    <ComponentModel.Browsable(False)> Public Overrides Property YRange() As CYSANEX.Math.RangeF
        Get
            Return intFrameCalcY.Range
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            ' Maximum goes first into Reset. intZoomInitialRect keeps the range: Y from Min,
            ' Height from Value.dx.
            intFrameCalcY.Reset(Value.Max, Value.Min)
            intZoomInitialRect.Y = Value.Min
            intZoomInitialRect.Height = Value.dx
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    <ComponentModel.Browsable(False)> Public Overrides Property XRange() As CYSANEX.Math.RangeF
        Get
            Return intFrameCalcX.Range
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            intFrameCalcX.Reset(Value.Max, Value.Min)
            intZoomInitialRect.X = Value.Min
            intZoomInitialRect.Width = Value.dx
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    Public Property XMin() As Double Implements IVisorDataRanges.XMin
        Get
            Return intFrameCalcX.Min
        End Get
        Set(ByVal Value As Double)
            ' XMax is read from the frame before Reset, so the upper end is kept. Example: range
            ' 0..10, XMin = 2 gives Reset(10, 2), X = 2, Width = 8. Both values are narrowed to
            ' Single.
            intFrameCalcX.Reset(CType(XMax, Single), CType(Value, Single))
            intZoomInitialRect.X = CType(Value, Single)
            intZoomInitialRect.Width = CType(XMax - Value, Single)
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    Public Property XMax() As Double Implements IVisorDataRanges.XMax
        Get
            Return intFrameCalcX.Max
        End Get
        Set(ByVal Value As Double)
            ' The lower end is read from the frame and kept; only Width of intZoomInitialRect is
            ' updated, and its X is left as it is.
            intFrameCalcX.Reset(CType(Value, Single), CType(XMin, Single))
            intZoomInitialRect.Width = CType(Value - XMin, Single)
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    Public Property YMin() As Double Implements IVisorDataRanges.YMin
        Get
            Return intFrameCalcY.Min
        End Get
        Set(ByVal Value As Double)
            ' Same as XMin, on the Y frame: YMax is read first, so the upper end stays.
            intFrameCalcY.Reset(CType(YMax, Single), CType(Value, Single))
            intZoomInitialRect.Y = CType(Value, Single)
            intZoomInitialRect.Height = CType(YMax - Value, Single)
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property

    Public Property YMax() As Double Implements IVisorDataRanges.YMax
        Get
            Return intFrameCalcY.Max
        End Get
        Set(ByVal Value As Double)
            ' Only Height of intZoomInitialRect is updated; its Y is left as it is.
            intFrameCalcY.Reset(CType(Value, Single), CType(YMin, Single))
            intZoomInitialRect.Height = CType(Value - YMin, Single)
            wasRedrawed = False
            RaiseScaleChange(Me, New EventArgs)
            Refresh()
        End Set
    End Property
#End Region

    Public Overrides Sub Zoom(ByVal Back As EZoomType)
        ' Back reads intZoomPreviousRect, which only Zoom(Rect) writes. This method does not
        ' update it, so a second Back returns to the same ranges instead of stepping further back.
        If Back = EZoomType.Back Then
            ' Right is Left plus Width, so it is the stored maximum and goes first into Reset.
            intFrameCalcX.Reset(intZoomPreviousRect.Right, intZoomPreviousRect.Left)
            intFrameCalcY.Reset(intZoomPreviousRect.Bottom, intZoomPreviousRect.Top)
        ElseIf Back = EZoomType.ToFit Then
            ' ToFit recomputes the ranges from the graphs and keeps them as the new initial
            ' rectangle.
            intZoomInitialRect = GetRangesFromGoVs()
            intFrameCalcX.Reset(intZoomInitialRect.Right, intZoomInitialRect.Left)
            intFrameCalcY.Reset(intZoomInitialRect.Bottom, intZoomInitialRect.Top)
        ElseIf Back = EZoomType.ToFitHorizontal Then
            ' The whole rectangle is recomputed and stored, but only the X frame is reset; the Y
            ' frame keeps its range.
            intZoomInitialRect = GetRangesFromGoVs()
            intFrameCalcX.Reset(intZoomInitialRect.Right, intZoomInitialRect.Left)
        ElseIf Back = EZoomType.ToFitVertical Then
            intZoomInitialRect = GetRangesFromGoVs()
            intFrameCalcY.Reset(intZoomInitialRect.Bottom, intZoomInitialRect.Top)
        End If
        ' Every branch, including a value that matches none of them, ends with ScaleChange and a
        ' repaint.
        wasRedrawed = False
        RaiseScaleChange(Me, New EventArgs)
        Refresh()
    End Sub

    <ComponentModel.Description("Mouse Left Button coordinates into the Visor")> _
    Public Overrides Property Cursor1Position() As PointF
        Get
            Return intCursor1Pos
        End Get
        Set(ByVal Value As PointF)
            intCursor1Pos = Value
        End Set
    End Property

    <ComponentModel.Description("Mouse Right Button coordinates into the Visor")> _
    Public Overrides Property Cursor2Position() As PointF
        Get
            Return intCursor2Pos
        End Get
        Set(ByVal Value As PointF)
            intCursor2Pos = Value
        End Set
    End Property


#End Region


#Region " Zoom and Pan 1 "


    Public Overrides Sub Pan(ByVal Direction As garviTor.EDirection)
        ' Delegates with intPanPercentage, which Initialize sets to 10.
        Pan(Direction, intPanPercentage)
    End Sub

    Public Overrides Sub Pan(ByVal Direction As garviTor.EDirection, ByVal Percentage As Single)
        ' A zero or negative percentage leaves the view unchanged.
        If Percentage <= 0 Then Exit Sub

        Dim p As PointF

        ' Each direction scales the frames' Offset by 1 - P/100 (N, W) or 1 + P/100 (S, E);
        ' diagonals scale both. Example: X Offset 50, E, 10 % gives 55. The step is proportional
        ' to Offset, so an Offset of 0 gives a step of 0. If Direction matches none of the eight
        ' values, p keeps its default of (0, 0).
        If Direction = garviTor.EDirection.N Then
            p = New PointF(intFrameCalcX.Offset, intFrameCalcY.Offset * (1 - Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.NW Then
            p = New PointF(intFrameCalcX.Offset * (1 - Percentage / 100.0F), intFrameCalcY.Offset * (1 - Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.NE Then
            p = New PointF(intFrameCalcX.Offset * (1 + Percentage / 100.0F), intFrameCalcY.Offset * (1 - Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.S Then
            p = New PointF(intFrameCalcX.Offset, intFrameCalcY.Offset * (1 + Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.SW Then
            p = New PointF(intFrameCalcX.Offset * (1 - Percentage / 100.0F), intFrameCalcY.Offset * (1 + Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.SE Then
            p = New PointF(intFrameCalcX.Offset * (1 + Percentage / 100.0F), intFrameCalcY.Offset * (1 + Percentage / 100.0F))
        ElseIf Direction = garviTor.EDirection.W Then
            p = New PointF(intFrameCalcX.Offset * (1 - Percentage / 100.0F), intFrameCalcY.Offset)
        ElseIf Direction = garviTor.EDirection.E Then
            p = New PointF(intFrameCalcX.Offset * (1 + Percentage / 100.0F), intFrameCalcY.Offset)
        End If

        ' Factor 1 keeps both spans, so only the center moves. Zoom(Rect) stores the ranges from
        ' before, so a Zoom Back returns to the view before the Pan.
        Zoom(1, p)
    End Sub


    Public Overrides Sub Pan(ByVal ToPoint As PointF)
        ' ToPoint becomes the center of a view with the same spans.
        Zoom(1, ToPoint)
    End Sub

    ''' <summary>
    ''' Divides both spans by factor around Center; 1 only moves the view there.
    ''' </summary>
    Public Overrides Sub Zoom(ByVal factor As Single, ByVal Center As PointF)
        ' Example: X span 100, factor 2, center X 30 gives dx 50, so Left 5 and Width 50, an X
        ' range of 5..55. A factor above 1 narrows the view and a factor below 1 widens it.
        Dim dx As Single = intFrameCalcX.GetDY / factor, dy As Single = intFrameCalcY.GetDY / factor
        Zoom(New RectangleF(Center.X - dx / 2, Center.Y - dy / 2, dx, dy))
    End Sub

    Public Overrides Sub Zoom(ByVal Corner1 As PointF, ByVal Corner2 As PointF)
        ' The corners are not reordered: Corner1 gives Left and Top, so Width and Height are
        ' negative when Corner2 lies before it.
        Zoom(New RectangleF(Corner1.X, Corner1.Y, Corner2.X - Corner1.X, Corner2.Y - Corner1.Y))
    End Sub

    ''' <summary>
    ''' X becomes Left to Right and Y Top to Bottom; the ranges before are kept for Zoom Back.
    ''' </summary>
    Public Overrides Sub Zoom(ByVal Rect As RectangleF)
        ' Built from Min and span, so Zoom Back later gets Right = Min + GetDY back as the
        ' maximum.
        intZoomPreviousRect = New RectangleF(intFrameCalcX.Min, intFrameCalcY.Min, intFrameCalcX.GetDY, intFrameCalcY.GetDY)
        ' Right and Bottom go first, matching Reset's max-then-min order used throughout.
        intFrameCalcX.Reset(Rect.Right, Rect.Left)
        intFrameCalcY.Reset(Rect.Bottom, Rect.Top)
        wasRedrawed = False
        RaiseScaleChange(Me, New EventArgs)
        Refresh()
    End Sub


#End Region


#Region " Add IOutPut to the Visor  "


    Public Overloads Overrides Sub Add(ByVal O As IOutput)
        ' By default every output gets a graph of its own.
        Add(O, Visor2DGoV.GovCreation.New)
    End Sub

    Public Overloads Overrides Sub Add(ByVal O As IOutput, ByVal Creation As Visor2DGoV.GovCreation)
        ' With any other creation mode the output joins whatever graph is current. After a Remove,
        ' or before the first graph exists, there is none, and a new one is created.
        If Creation = Visor2DGoV.GovCreation.New OrElse intCurrentGoV Is Nothing Then
            CreateGraph()
        End If
        ' In any creation mode other than New, the output is added next to the outputs already in
        ' that graph.
        intCurrentGoV.Add(O)
        ' Any earlier attachment is removed first, so the handler is attached once per graph and
        ' OnDataChanged runs once per change.
        RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
        AddHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
    End Sub

    Public Overloads Overrides Sub Add(ByVal O As IOutput, ByVal GraphId As Integer)
        Stop ' Method Not Allready Implemented
    End Sub

#End Region

#Region " Remove "
    Public Function Remove(ByVal IdValue As Integer) As Boolean
        ' The index is a position in intArrGoV. Graphs after it shift down one place, so their
        ' positions, and the colors SetSubObjectColor assigns by position, change.
        If IdValue >= 0 And IdValue < intArrGoV.Count Then
            ' The removed graph is made current only so its handler can be detached; the current
            ' graph is Nothing afterwards.
            intCurrentGoV = CType(GetGraph(IdValue), GraphOfVisorSimple)
            RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            intArrGoV.RemoveAt(IdValue)
            intCurrentGoV = Nothing
            Refresh()
            Return True
        End If
        Return False
    End Function

    Public Function Remove(ByVal o As IOutput) As Boolean
        Dim Index As Integer
        ' Position of the first graph bound to o, or -1.
        Index = GetIndex(o)
        If Index >= 0 Then
            intCurrentGoV = CType(GetGraph(Index), GraphOfVisorSimple)
            RemoveHandler intCurrentGoV.DataChanged, AddressOf OnDataChanged
            ' Removes the graph by reference, the same entry that was found at Index.
            intArrGoV.Remove(intCurrentGoV)
            intCurrentGoV = Nothing
            Refresh()
            Return True
        End If
        Return False
    End Function
#End Region

    Public Overloads Function GetIndex(ByVal o As MidRange.IOutput) As Integer
        Dim i As Integer
        Dim Gov2D As GraphOfVisorSimple
        ' Linear scan comparing by reference (Is), so the first match wins; a Nothing argument
        ' matches a graph whose BindedObject is Nothing.
        For i = 0 To intArrGoV.Count - 1
            ' Every entry is cast to GraphOfVisorSimple; an entry of another type throws
            ' InvalidCastException.
            Gov2D = CType(intArrGoV.Item(i), GraphOfVisorSimple)
            If o Is Gov2D.BindedObject Then
                Return i
            End If
        Next
        Return -1
    End Function

    <Obsolete("Usar SetRanges XRange e YRange)")> Private Function SetXRange(ByVal Xmax As Single, ByVal Xmin As Single) As Boolean

        ' Equal limits are rejected too; an error message is raised and the frame is left
        ' unchanged.
        If Xmin >= Xmax Then
            RaiseSendMessage(Me, New garviTor.MessageEventArgs("XMax value must be greater than XMin value", garviTor.MessageEventArgs.EMessageType.Error))
            Return False
        Else
            intFrameCalcX.Reset(Xmax, Xmin)
            intZoomInitialRect.X = Xmin
            intZoomInitialRect.Width = Xmax - Xmin
            Return True
        End If
    End Function

    'In DESuse 
    <Obsolete("Usar SetRanges XRange e YRange)")> Private Function SetYRange(ByVal Ymax As Single, ByVal Ymin As Single) As Boolean

        ' Same rule as SetXRange, for the Y frame.
        If Ymin >= Ymax Then
            RaiseSendMessage(Me, New garviTor.MessageEventArgs("YMax value must be greater than YMin value", garviTor.MessageEventArgs.EMessageType.Error))
            Return False
        Else
            intFrameCalcY.Reset(Ymax, Ymin)
            intZoomInitialRect.Y = Ymin
            intZoomInitialRect.Height = Ymax - Ymin
            Return True
        End If
    End Function

#Region "  Funções  "


    Public Overrides Function InvCalc(ByVal s As Double) As Double
        ' InvCalc and Calc work on the Y frame only; SCalcX and SInvCalcX are the X counterparts.
        Return intFrameCalcY.CalcInv(CSng(s))
    End Function

    Public Overrides Function Calc(ByVal s As Double) As Double
        Return intFrameCalcY.Calc(CSng(s))
    End Function

    Public Overrides Function UCalcS(ByVal s As Double) As Double
        ' The X conversion is applied first and its result goes through the Y frame; UInvCalcS
        ' applies the inverses in reverse order to undo this.
        Return intFrameCalcY.UCalcS(intFrameCalcX.UCalcS(s))
    End Function

    Public Overrides Function UInvCalcS(ByVal s As Double) As Double
        Return intFrameCalcX.UInvCalcS(intFrameCalcY.UInvCalcS(s))
    End Function

    Public Overrides Function SCalcX(ByVal s As Double) As Double
        ' CSng narrows the Double argument to the frame's Single.
        Return intFrameCalcX.Calc(CSng(s))
    End Function

    Public Overrides Function SInvCalcX(ByVal s As Double) As Double
        Return intFrameCalcX.CalcInv(CSng(s))
    End Function

    Public Overrides Function SCalcY(ByVal s As Double) As Double
        Return intFrameCalcY.Calc(CSng(s))
    End Function

    Public Overrides Function SInvCalcY(ByVal s As Double) As Double
        Return intFrameCalcY.CalcInv(CSng(s))
    End Function

    Public Overrides Function UCalcXS(ByVal s As Double) As Double
        Return intFrameCalcX.UCalcS(s)
    End Function

    Public Overrides Function UCalcYS(ByVal s As Double) As Double
        Return intFrameCalcY.UCalcS(s)
    End Function

    Public Overrides Function UInvCalcXS(ByVal s As Double) As Double
        Return intFrameCalcX.UInvCalcS(s)
    End Function

    Public Overrides Function UInvCalcYS(ByVal s As Double) As Double
        Return intFrameCalcY.UInvCalcS(s)
    End Function


    Public Overrides Function Coordinate(ByVal p As PointF) As PointF

        Dim t As New PointF
        ' Each component goes through its own frame; the (x, y) overload does the same in one
        ' expression.
        t.X = intFrameCalcX.Calc(p.X)
        t.Y = intFrameCalcY.Calc(p.Y)
        Return t
    End Function

    Public Overrides Function Coordinate(ByVal x As Single, ByVal y As Single) As PointF

        Return New PointF(intFrameCalcX.Calc(x), intFrameCalcY.Calc(y))

    End Function

    Public Overrides Function XCoordinate(ByVal s As Single) As Single
        Return intFrameCalcX.Calc(s)
    End Function

    Public Overrides Function YCoordinate(ByVal s As Single) As Single
        Return intFrameCalcY.Calc(s)
    End Function

#End Region

#Region " Is Logaritmic "

    <ComponentModel.Browsable(False)> Public Overrides ReadOnly Property YIsLogaritmic() As Boolean
        Get
            ' Only the Logarithmic axis type counts as logarithmic.
            If intFrameCalcY.AxisType = garviTor.EAxisType.Logarithmic Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    <ComponentModel.Browsable(False)> Public Overrides ReadOnly Property XIsLogaritmic() As Boolean
        Get
            If intFrameCalcX.AxisType = garviTor.EAxisType.Logarithmic Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region " Graphs Image  "

    Public Overrides Function GetPreviewImage() As Image

        ' The Graphics draws on intBmp itself, so the returned image is the visor's own buffer: it
        ' is repainted on every call and replaced when a resize creates a new buffer.
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(intBmp)

        Dim p As New PaintEventArgs(g, New Rectangle(0, 0, intBmp.Width, intBmp.Height))
        ' Same order as Redraw (background, axes, graphs), but without Redraw's checks of
        ' EngineState and visibility.
        Clear(Me, p)
        intFrameCalcX.Redraw(Me, p)
        intFrameCalcY.Redraw(Me, p)
        ' intCurrentGoV is the loop variable, so after the loop it refers to the last graph, and a
        ' later Add without New adds to that graph.
        For Each intCurrentGoV In intArrGoV
            intCurrentGoV.Redraw(Me, p)
        Next
        ' Only the Graphics and PaintEventArgs are disposed; the bitmap is returned.
        g.Dispose()
        p.Dispose()

        Return intBmp


    End Function

    Public Overrides Function GetPreviewImage(ByVal ImageSize As Drawing.Size) As Image
        Dim g As System.Drawing.Graphics
        Dim FullImageBmp As Bitmap
        Dim bmp As New Bitmap(ImageSize.Width, ImageSize.Height)
        g = Graphics.FromImage(bmp)
        ' The full-size image is stretched into the requested size: 800x600 into 200x150 scales
        ' each side to a quarter, and the aspect ratio is not kept when the two ratios differ.
        FullImageBmp = CType(GetPreviewImage(), Bitmap)
        g.DrawImage(FullImageBmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        g.Dispose()
        Return bmp
    End Function

    Public Overrides Function GetPreviewImage(ByVal GoV As GraphOfVisorBase) As Image
        If intArrGoV.Contains(GoV) = True Then
            ' Size here is the visor's own Size property, so the preview has the current size.
            Return GetPreviewImage(GoV, Size)
        Else
            RaiseSendMessage(Me, New garviTor.MessageEventArgs("The GoV isn't included in this Visor", garviTor.MessageEventArgs.EMessageType.Warning))
            Return Nothing
        End If
    End Function

    Public Overrides Function GetPreviewImage(ByVal GoV As GraphOfVisorBase, ByVal size As Size) As Image
        If intArrGoV.Contains(GoV) Then
            ' The given graph becomes the current one and stays current after the call.
            intCurrentGoV = CType(GoV, GraphOfVisorSimple)

            Dim Bmp As New Bitmap(size.Width, size.Height)
            Dim G As Graphics = Graphics.FromImage(Bmp)
            Dim p As New PaintEventArgs(G, New Rectangle(0, 0, size.Width, size.Height))
            Clear(Me, p)
            ' The parameter size and the property Size differ only in case, which VB treats as the
            ' same name, so the property is reached through Me.
            Dim PreSize As Size = Me.Size

            ' The visor is resized for the time of the drawing. The Size setter makes a new intBmp
            ' and gives the axes the new borders, so the axes are laid out for the requested size.
            ' intDisableRefresh is set before the switch and cleared after the restore.
            If size <> Me.Size Then
                intDisableRefresh = True

                PreSize = Me.Size
                Me.Size = size
            End If

            intFrameCalcX.Redraw(Me, p)
            intFrameCalcY.Redraw(Me, p)

            If Not intCurrentGoV Is Nothing Then
                intCurrentGoV.Redraw(Me, p)
            End If

            ' PreSize equals Me.Size when no switch happened, so the restore runs only after a
            ' switch.
            If PreSize <> Me.Size Then
                Me.Size = PreSize
                intDisableRefresh = False
            End If

            G.Dispose()
            p.Dispose()
            ' The visor is repainted at its restored size.
            Refresh()
            Return Bmp

        Else
            RaiseSendMessage(Me, New garviTor.MessageEventArgs("The GoV isn't included in this Visor", garviTor.MessageEventArgs.EMessageType.Warning))
            Return Nothing
        End If
    End Function
#End Region

#Region " ColoRS Managemet "

    Protected Overrides Sub SetSubObjectColor()

        ' Until the frames exist the whole step is skipped, including the graph pens.
        If Not intFrameCalcX Is Nothing Then
            intFrameCalcX.ArrayOfColor = BVArrayColor
            intFrameCalcY.ArrayOfColor = BVArrayColor
            Dim i As Integer
            Dim g As IGraphOfVisor
            For i = 0 To intArrGoV.Count - 1
                g = CType(intArrGoV.Item(i), IGraphOfVisor)
                ' The graph at position i gets the color entry of value i, so positions and colors
                ' stay paired after removals once this runs again.
                g.Pen.Color = BVArrayColor.SisColor(CType(i, BV2DColors))
            Next

        End If

    End Sub

#End Region

#Region "  Create Delete and Activate Graphs  "

    Public Sub ClearAll()
        ' The list is emptied and the current graph dropped; a following Add creates a new graph.
        Clear()
        intArrGoV.Clear()
        intCurrentGoV = Nothing
        GC.Collect()
    End Sub

    Protected Overridable Function CreateGraph() As Integer
        ' The pen starts with Color1 and is passed to the graph; its color and width are then
        ' changed on the same Pen object.
        Dim aPen As New Pen(BVArrayColor.SisColor(BV2DColors.Color1))

        intCurrentGoV = New GraphOfVisorSimple(Me, aPen, SubGraphType.YX)

        ' Count is taken before Add, so the first graph gets value 0 and the second 1, the same
        ' pairing SetSubObjectColor uses.
        aPen.Color = BVArrayColor.SisColor(CType(0 + intArrGoV.Count, BV2DColors))
        aPen.Width = 2
        intCurrentGoV.LineType = TypeOfVisorLine.SolidWithCalculatedPoints
        intArrGoV.Add(intCurrentGoV)
        aPen = Nothing
        ' Returns the graph's Id, not its position in intArrGoV.
        Return intCurrentGoV.Id
    End Function

    Public Function GetGraph(ByVal O As IOutput) As GraphOfVisorBase
        Dim Index As Integer

        Index = GetIndex(O)
        If Index >= 0 Then
            ' This overload reports a missing output as a warning and returns Nothing, while the
            ' index overload throws.
            Return CType(intArrGoV.Item(Index), GraphOfVisorBase)
        Else
            RaiseSendMessage(Me, New garviTor.MessageEventArgs("Object not found", garviTor.MessageEventArgs.EMessageType.Warning))
            Return Nothing
        End If
    End Function


    Public Function GetGraph(ByVal Index As Integer) As GraphOfVisorBase
        If Index >= 0 And Index < intArrGoV.Count Then
            Return CType(intArrGoV.Item(Index), GraphOfVisorBase)
        Else
            Throw New Exception("Index out of bounds")
        End If
    End Function


    Public Function Remove(ByVal GoV As GraphOfVisorBase) As Boolean
        If intArrGoV.Contains(GoV) Then
            Dim SimpleGoV As GraphOfVisorSimple = TryCast(GoV, GraphOfVisorSimple)
            ' Only GraphOfVisorSimple instances have their handler detached; intCurrentGoV is left
            ' as it is.
            If Not SimpleGoV Is Nothing Then RemoveHandler SimpleGoV.DataChanged, AddressOf OnDataChanged
            intArrGoV.Remove(GoV)
            Refresh()
            Return True
        Else
            Return False
        End If
    End Function


    Public Function Contains(ByVal GoV As GraphOfVisorBase) As Boolean
        Return intArrGoV.Contains(GoV)
    End Function

    <ComponentModel.Browsable(False)> _
    Public Property CurrentGoV() As GraphOfVisorSimple
        Get
            If Not intCurrentGoV Is Nothing Then

                Return intCurrentGoV
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As GraphOfVisorSimple)
            ' Nothing is ignored, so this property cannot clear the current graph; Remove and
            ' ClearAll do that.
            If Not Value Is Nothing Then intCurrentGoV = Value
        End Set
    End Property

    Public ReadOnly Property GraphCount() As Integer
        Get
            Return intArrGoV.Count
        End Get
    End Property

#End Region

#Region " Redraw Methods 1 "

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        If EngineState = EEngineState.Running And intVisible = True Then
            ' A resize flagged by OnResize is applied before drawing, so the buffer and the axes
            ' match the control.
            If wasResized Then DoResize()
            Clear(sender, p)

            intFrameCalcX.Redraw(Me, p)
            intFrameCalcY.Redraw(Me, p)

            ' Graphs are drawn after the axes, so they appear on top.
            RefreshValues(sender, p)

            wasRedrawed = True
        End If
    End Sub

    Private Sub RefreshValues(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        ' A Refreshing state is also accepted. The state is switched while the graphs draw and
        ' then set to Running, even when it was Refreshing on entry.
        If EngineState = EEngineState.Running Or EngineState = EEngineState.Refreshing Then

            EngineState = EEngineState.RedrawingValues
            Dim i As Integer
            Dim GoV As IGraphOfVisor
            For i = 0 To intArrGoV.Count - 1
                GoV = CType(intArrGoV.Item(i), IGraphOfVisor)
                GoV.Redraw(Me, p)
            Next
            EngineState = EEngineState.Running
        End If
    End Sub

#End Region

#Region " Mouse Events "

    Protected Overrides Sub DoResize()

        ' Only Control mode follows the render control; External mode keeps sizes set through
        ' ScreenRectangle, Width or Height.
        If intResizeManaged = EResizeManaged.Control Then
            ' This exit leaves wasResized set, so the next Redraw tries again.
            If intBorders Is Nothing Then Exit Sub

            ' The screen rectangle covers the whole control from the origin.
            intBorders.ScreenRectangle = New Rectangle(0, 0, intRenderCtl.Width, intRenderCtl.Height)
            Me.intBmp = New Bitmap(intBorders.ScreenRectangle.Width, intBorders.ScreenRectangle.Height)
            intGraph = Graphics.FromImage(intBmp)

            intBorders.IsSimetrical = intIsSimetrical
            ' Before the frames exist, only the borders and the buffer are updated.
            If Not intFrameCalcX Is Nothing Then
                CType(intFrameCalcX, FrameAxisXY).FrameBorders = intBorders
                CType(intFrameCalcY, FrameAxisXY).FrameBorders = intBorders
                RaiseScaleChange(Me, New EventArgs)

            End If
        End If
        wasResized = False
    End Sub

    Protected Overrides Sub Cursor1Move(ByVal Loc As Point)
        ' CalcInv maps the pixel location to an axis value; the raw pixel location is kept
        ' separately in intCursor1Loc.
        intCursor1Pos.X = intFrameCalcX.CalcInv(Loc.X)
        intCursor1Pos.Y = intFrameCalcY.CalcInv(Loc.Y)
        intCursor1Loc = Loc
    End Sub


    Protected Overrides Sub Cursor2Move(ByVal Loc As Point)
        intCursor2Pos.X = intFrameCalcX.CalcInv(Loc.X)
        intCursor2Pos.Y = intFrameCalcY.CalcInv(Loc.Y)
        intCursor2Loc = Loc
    End Sub


    Protected Overrides Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Moves outside the data area are ignored entirely. Inside it, buttons other than left and
        ' right move no cursor but still raise the event.
        If intBorders.DataRectangle.Contains(e.X, e.Y) Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Cursor1Move(e.Location)
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                Cursor2Move(e.Location)
            End If

            RaiseMouseMove(Me, e)
        End If
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If intBorders.DataRectangle.Contains(e.X, e.Y) Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Cursor1Move(e.Location)
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                Cursor2Move(e.Location)
            End If
            RaiseMouseDown(Me, e)

            ' Selected is raised only while the object is not yet selected.
            If intSelectObj.IsSelected = False Then
                RaiseSelected(Me, New System.EventArgs())
            End If
        Else
            ' A click outside the data area clears the selection without raising an event.
            intSelectObj.IsSelected = False
        End If
    End Sub


    Protected Overrides Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If intBorders.DataRectangle.Contains(e.X, e.Y) Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Cursor1Move(e.Location)
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                Cursor2Move(e.Location)
            End If

            RaiseMouseUp(Me, e)
        Else
            intSelectObj.IsSelected = False
        End If
    End Sub


    Protected Overrides Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only sets flags; the work runs on the next Redraw through DoResize.
        If intAutoResize = True And intResizeManaged = EResizeManaged.Control Then
            wasResized = True
            wasRedrawed = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Every graph is cast to GraphOfVisorComplex. scY gets four values (ScaleY and ScaleYI) and
    ''' scX gets two. The result has X = scX.Min and Width = scX.GetDY, so Right and Bottom give the
    ''' maxima that Zoom passes to Reset.
    ''' </summary>
    Private Function GetRangesFromGoVs() As RectangleF
        Dim GovC As GraphOfVisorComplex
        Dim i As Integer
        Dim scY As New BVScale
        Dim scX As New BVScale
        For i = 0 To intArrGoV.Count - 1
            GovC = CType(intArrGoV.Item(i), GraphOfVisorComplex)
            scY.StorageMax(GovC.ScaleY.Max)
            scY.StorageMax(GovC.ScaleY.Min)
            scY.StorageMax(GovC.ScaleYI.Max)
            scY.StorageMax(GovC.ScaleYI.Min)
            scX.StorageMax(GovC.ScaleX.Max)
            scX.StorageMax(GovC.ScaleX.Min)
        Next
        Dim r As RectangleF
        r = New RectangleF(scX.Min, scY.Min, scX.GetDY, scY.GetDY)
        Return r
    End Function

    Protected Overridable Sub OnDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Rescaling and repainting happen only when auto refresh is on and the render control
        ' manages the size. DataChanged is raised in every configuration.
        If intAutoRefresh = True And intResizeManaged = EResizeManaged.Control Then
            ' AutoScale reads the Y frame's flag, yet ToFit resets both axes.
            If AutoScale Then
                Zoom(EZoomType.ToFit)
            End If
            ' Raised after any rescale and before the control repaints.
            RaiseDataChanged(sender, e)
            intRenderCtl.Refresh()
        Else
            RaiseDataChanged(sender, e)

        End If
    End Sub


End Class
