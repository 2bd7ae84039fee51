' Draws a linear chart axis, horizontal or vertical, with dotted tick lines, numeric tick labels,
' an optional solid zero line and a caption with a unit. Changing the screen rectangle or the
' frame borders resets the screen extents and marks the axis as needing calculation. Redraw then
' runs CalcLinearValues, which takes the scale from the base CalcValues and a rounded label step
' from GetSubDY. That fills in the tick count, the first tick value and the pixel offsets that
' DrawLinear reads. GetLabelsPosition places each label beside its tick according to the alignment
' settings, and errors go out through the OnError event as AxisErrorEventArgs.
Option Strict Off

Imports System.Drawing
Imports System.Windows.Forms
Imports garviTor
Imports IMidRange
Imports Microsoft.VisualBasic

''' <summary>
''' Event data for OnError, pairing a CommonAxisErrors code with free text.
''' </summary>
Public Class AxisErrorEventArgs
    Inherits EventArgs
    '******************************************************************
    ' Error codes
    '******************************************************************
    Public Description As String
    Public KnowError As CommonAxisErrors

    ''' <summary>
    ''' The parameter shadows the field of the same name, so Me is needed to assign the field.
    ''' </summary>
    Sub New(ByVal KnowError As CommonAxisErrors, ByVal ErrorDescription As String)
        Me.KnowError = KnowError
        Description = ErrorDescription
    End Sub

End Class

Public Class FrameAxisXY
    Inherits FrameAxisBase
    Implements IFrameAxisXY
    '******************************************************************
    ' Constructor
    ' Th preset should be the labels, but according with wether is Horizontal or Vertical
    ' and to make easier bin Matlab
    '******************************************************************
#Region " Private Variables"
    '******************************************************************
    ' Sub Axis Commons
    '******************************************************************
    ' start first Offset
    Protected subAxisOffsetValue As Single
    ' start first Offset
    Protected subAxisOffset As Single
    ' Increment value as tick separation
    Protected intSubAxisIncrement As Single
    ''' <summary>
    ''' Value step between labelled ticks in data units, as chosen by GetSubDY; intSubAxisIncrement
    ''' holds the same step in pixels, which is this value times PEscale.
    ''' </summary>
    Protected intSubAxisLblIncrement As Single
    'The number og labels
    Protected intNumberOfAxis As Integer
    ''' <summary>
    ''' Screen position of value zero when zero lies in the range, otherwise -1; DrawAxis0 alone
    ''' decides whether the solid zero line is drawn.
    ''' </summary>
    Protected intOffsetAxis0 As Single
    Protected DrawAxis0 As Boolean

    ''' <summary>
    ''' Horizontal axes map values along X from left to right; vertical ones map along Y, with
    ''' larger values nearer the top.
    ''' </summary>
    Protected intIsHorizontal As Boolean

    Protected VAlignment As EVAlignment
    Protected HAlignment As EHAlignment

#End Region

#Region " Public Overridable Properties "

    '******************************************************************
    ' IsHorizontal property, should be done easyer using the external calls to the axis
    ' It should define wether is horizontal, just to return Visors label orientation
    '******************************************************************
    Public Sub New(ByVal DrawingRect As Rectangle, ByVal ArrayColors As BVSystemColors)
        ' Starts horizontal, with labels centered on and just under each tick, and marked as not
        ' calculated so the first Redraw computes the ticks.
        MyBase.New(ArrayColors)

        intBorders.ScreenRectangle = DrawingRect
        intIsHorizontal = True
        HAlignment = EHAlignment.alCenter
        VAlignment = EVAlignment.alTop

        blnIsCalculated = False
    End Sub

    ''' <summary>
    ''' The getter always reports linear; the setter changes nothing and only posts a warning
    ''' message.
    ''' </summary>
    Public Overridable Property AxisType() As EAxisType Implements IFrameAxisXY.AxisType
        Get
            Return EAxisType.linear
        End Get
        Set(ByVal Value As EAxisType)
            RaiseSendMessage(Me, New MessageEventArgs("This Axis only allow Linear scale", _
                MessageEventArgs.EMessageType.emtWarning))
        End Set
    End Property

    ''' <summary>
    ''' Changing the orientation does not recompute the screen extents; they are refreshed on the
    ''' next ScreenRectangle or FrameBorders assignment.
    ''' </summary>
    Public Overridable Property IsHorizontal() As Boolean Implements IFrameAxisXY.IsHorizontal
        Get
            Return intIsHorizontal
        End Get
        Set(ByVal Value As Boolean)
            intIsHorizontal = Value
        End Set
    End Property

#End Region


#Region " Public Properties "
    Public Overrides ReadOnly Property DataRectangle() As System.Drawing.Rectangle Implements IFrameAxis.DataRectangle
        Get
            Return intBorders.DataRectangle
        End Get
    End Property
    Public Overrides Property ScreenRectangle() As System.Drawing.Rectangle Implements IFrameAxis.ScreenRectangle
        Get
            Return intBorders.ScreenRectangle
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            intBorders.ScreenRectangle = Value

            ' The value range maps onto the data area's edges: minimum to the left and maximum to
            ' the right when horizontal, minimum to the bottom and maximum to the top when
            ' vertical.
            If intIsHorizontal Then
                intScreenMax = intBorders.DataRectangle.Right
                intScreenMin = intBorders.DataRectangle.Left
            Else
                intScreenMax = intBorders.DataRectangle.Top
                intScreenMin = intBorders.DataRectangle.Bottom
            End If

            ' Any new geometry invalidates the ticks: a dynamic axis returns to
            ' DynamicNotCalculated, which is the state Redraw waits for, and a static one goes to
            ' StaticToCalculate.
            If intEngineState = LocalEngineState.IsDynamic Then
                intEngineState = LocalEngineState.DynamicNotCalculated
            ElseIf intEngineState = LocalEngineState.IsStatic Then
                intEngineState = LocalEngineState.StaticToCalculate
            End If
            blnIsCalculated = False
        End Set
    End Property
    '******************************************************************
    ' Method to redim the Screenrectangle to enclose the ticks and labels
    ' Now is not operational, enclose properties should be set in the
    ' frame box class, so, a rectangle value for enclose the frame should
    ' be outside the objects
    '******************************************************************
    Overrides Sub ResetScreen(ByVal ScrMax As Integer, ByVal ScrMin As Integer)
        ' Stores the new extents, then resizes the screen rectangle along the axis to ScreenDY
        ' plus room for the labels and the border, keeping the data height or width across it.
        intScreenMin = ScrMin
        intScreenMax = ScrMax

        Dim rectTmp As Rectangle
        If intIsHorizontal Then
            rectTmp = New Rectangle( _
                    intBorders.ScreenRectangle.X, _
                    intBorders.ScreenRectangle.Y, _
                    CInt(ScreenDY + intBorders.XLabelsWidth + intBorders.RightBorder), _
                    intBorders.DataRectangle.Height)
        Else
            rectTmp = New Rectangle(intBorders.ScreenRectangle.X, _
                intBorders.ScreenRectangle.Y, _
                intBorders.DataRectangle.Width, _
                CInt(ScreenDY + intBorders.YLabelsHeight + intBorders.TopBorder))
        End If
        intBorders.ScreenRectangle = rectTmp

        If intEngineState = LocalEngineState.IsDynamic Then
            intEngineState = LocalEngineState.DynamicNotCalculated
        ElseIf intEngineState = LocalEngineState.IsStatic Then
            intEngineState = LocalEngineState.StaticToCalculate
        End If
        blnIsCalculated = False

    End Sub
    Public Overrides Property FrameBorders() As FrameBorders
        Get
            Return intBorders
        End Get
        Set(ByVal Value As FrameBorders)
            intBorders = Value
            ' Displaced borders use the data area's absolute edges; otherwise the extents are
            ' local, running from 0 to the data width or height, and vertically the maximum maps
            ' to the height instead of the top.
            If intBorders.IsDesplaced Then
                If intIsHorizontal Then
                    intScreenMax = intBorders.DataRectangle.Right
                    intScreenMin = intBorders.DataRectangle.Left
                Else
                    intScreenMax = intBorders.DataRectangle.Top
                    intScreenMin = intBorders.DataRectangle.Bottom
                End If
            Else
                If intIsHorizontal Then
                    intScreenMax = intBorders.DataRectangle.Width
                    intScreenMin = 0
                Else
                    intScreenMax = intBorders.DataRectangle.Height
                    intScreenMin = 0
                End If
            End If
            If intEngineState = LocalEngineState.IsDynamic Then
                intEngineState = LocalEngineState.DynamicNotCalculated
            ElseIf intEngineState = LocalEngineState.IsStatic Then
                intEngineState = LocalEngineState.StaticToCalculate
            End If
            blnIsCalculated = False
        End Set
    End Property


    Public Property VerticalLabelAlignment() As EVAlignment
        Get
            Return VAlignment
        End Get
        Set(ByVal Value As EVAlignment)
            VAlignment = Value
        End Set
    End Property

    Public Property HorizontalLabelAlignment() As EHAlignment
        Get
            Return HAlignment
        End Get
        Set(ByVal Value As EHAlignment)
            HAlignment = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Sets the caption to x or y according to orientation and hides the placeholder unit.
    ''' </summary>
    Overrides Sub UseDefaultLabels()
        If intIsHorizontal Then
            intAxisLabel.Text = "x"
        Else
            intAxisLabel.Text = "y"
        End If
        intAxisLabelUnit.Text = "[-]"
        intAxisLabelUnit.Visible = False
    End Sub
    '******************************************************************
    ' Calc Increment  of the labeled values for linear axis increment
    ' Takes only the most significant digit approximating to 5-2-1 scales
    ' In this overridable method, any modification to the final increment 
    ' accordind with the maximum and minimum possible (intval)can be treated
    '******************************************************************
    Protected Overridable Function GetSubDY(ByVal mintmp As Single, ByVal maxtmp As Single) As Single
        ' Picks the label step from the leading digit of the range: the range is divided by 10
        ' raised to its order, and the band the mantissa falls in selects 0.2, 0.25, 0.5, 1 or 2
        ' times that power. For example, with order 1 a range of 37 gives a mantissa of 3.7, which
        ' is under 6, so the step is 10 and the range spans about four labelled steps.
        Dim TmpXint As Single
        Dim TmpOO As Single
        TmpXint = (maxtmp - mintmp)
        TmpOO = CYSANEX.Math.BVMathFunctions.Order(TmpXint)
        TmpXint = TmpXint / 10 ^ TmpOO
        If TmpXint < 1 Then
            Return 0.2 * 10 ^ TmpOO
        ElseIf TmpXint < 2 Then
            Return 0.25 * 10 ^ TmpOO
        ElseIf TmpXint < 3 Then
            Return 0.5 * 10 ^ TmpOO
        ElseIf TmpXint < 6 Then
            Return 10 ^ TmpOO
        ElseIf TmpXint < 10 Then
            Return 2 * 10 ^ TmpOO
        Else
            Debugger.Break()
            Return 10 * 10 ^ TmpOO
        End If

    End Function


    ''' <summary>
    ''' Recomputes the scale and the ticks for the given limits and flags the result as current.
    ''' </summary>
    Protected Overloads Sub CalcInternalValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        CalcLinearValues(MinTmp, MaxTmp)
        blnIsCalculated = True
    End Sub

    '******************************************************************
    ' Calc the values
    '******************************************************************
    Protected Overridable Sub CalcLinearValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        ' The scale is always fitted to the incoming limits first; the auto-adjust branches below
        ' may refit it to widened limits.
        CalcValues(MinTmp, MaxTmp)
        intSubAxisLblIncrement = GetSubDY(MinTmp, MaxTmp)
        DrawAxis0 = True ' my need to look for something else

        ' When zero lies in the range, ticks fall on whole multiples of the step. Example: limits
        ' -3..7 with step 2 give 1 + Floor(3.5) - Ceiling(-1.5) = 1 + 3 + 1 = 5 ticks at -2, 0, 2,
        ' 4 and 6, and the first tick sits one pixel step before the zero position.
        If MaxTmp >= 0 And MinTmp <= 0 Then
            intNumberOfAxis = CInt(1 + Math.Floor(MaxTmp / intSubAxisLblIncrement) - Math.Ceiling(MinTmp / intSubAxisLblIncrement))
            ' With values calculated AXIS0 is always visible (? other way I thinks not)
            intOffsetAxis0 = POriginOrdinate
            intSubAxisIncrement = intSubAxisLblIncrement * PEscale
            subAxisOffsetValue = CSng(Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisLblIncrement)
            subAxisOffset = CSng(intOffsetAxis0 + Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisIncrement)
        Else
            ' The range excludes zero here. With auto adjust on, a range that comes within 20
            ' percent of zero is stretched to include it, so the zero line and a round first label
            ' appear.
            If intAutoAdjustLimits Then
                ' if Maxtmp >0 use 0 as option for MinTmp
                If MaxTmp > 0 And MinTmp - 0.2 * MaxTmp <= 0 Then
                    ' * 0.2 to allow some margin before linear adjust...
                    MinTmp = 0
                    ' Both limits are positive here and the minimum is at most a fifth of the
                    ' maximum. For example, 1.5..10 becomes 0..10 while 3..10 does not; the scale
                    ' and step are refitted to the widened range and the ticks start at zero.
                    CalcValues(MinTmp, MaxTmp)
                    intSubAxisLblIncrement = GetSubDY(MinTmp, MaxTmp)
                    If intSubAxisLblIncrement = 0 Then Debugger.Break()

                    ' Ticks run from 0 up to the last whole step not above the maximum: 0..10 with
                    ' step 2 gives 6 ticks.
                    intNumberOfAxis = CInt(Math.Floor(MaxTmp / intSubAxisLblIncrement)) + 1
                    intOffsetAxis0 = POriginOrdinate
                    intSubAxisIncrement = intSubAxisLblIncrement * PEscale
                    subAxisOffsetValue = 0
                    subAxisOffset = intOffsetAxis0

                ElseIf MaxTmp - 0.2 * MinTmp >= 0 And MinTmp <= 0 Then
                    ' Mirror case for all-negative data whose maximum is within a fifth of the
                    ' minimum's size, e.g. -10..-1.5 becomes -10..0. MinTmp and MaxTmp are passed
                    ' by value, so the stored Min and Max keep their original values.
                    MaxTmp = 0
                    CalcValues(MinTmp, MaxTmp)
                    intNumberOfAxis = -CInt(MinTmp / intSubAxisLblIncrement) + 1
                    intOffsetAxis0 = POriginOrdinate

                    intSubAxisLblIncrement = GetSubDY(MinTmp, MaxTmp)
                    If intSubAxisLblIncrement = 0 Then Debugger.Break()

                    ' The tick count, offsets and first label are then recomputed as in the case
                    ' where zero is inside the range.
                    intNumberOfAxis = CInt(1 + Math.Floor(MaxTmp / intSubAxisLblIncrement) - Math.Ceiling(MinTmp / intSubAxisLblIncrement))
                    intOffsetAxis0 = POriginOrdinate
                    intSubAxisIncrement = intSubAxisLblIncrement * PEscale
                    subAxisOffsetValue = CSng(Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisLblIncrement)
                    subAxisOffset = CSng(intOffsetAxis0 + Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisIncrement)
                Else
                    ' Ranges too far from zero, or any range when auto adjust is off, keep their
                    ' limits and get ticks without a zero line.
                    CalcLimits(MaxTmp, MinTmp)
                End If
            Else
                CalcLimits(MaxTmp, MinTmp)
            End If
        End If
    End Sub

    Protected Overridable Sub CalcLimits(ByVal MaxTmp As Single, ByVal MinTmp As Single)
        ' Counts the step multiples inside the range; e.g. 12..37 with step 5 gives 1 + 7 - 3 = 5
        ' ticks at 15, 20, 25, 30 and 35.
        intNumberOfAxis = CInt(1 + Math.Floor(MaxTmp / intSubAxisLblIncrement) - Math.Ceiling(MinTmp / intSubAxisLblIncrement))
        ' -1 marks that there is no zero position; drawing checks only DrawAxis0, so the zero line
        ' is suppressed.
        intOffsetAxis0 = -1
        DrawAxis0 = False
        intSubAxisIncrement = intSubAxisLblIncrement * PEscale
        Dim intX As Single = CSng(Math.Ceiling(MinTmp / intSubAxisLblIncrement))
        subAxisOffsetValue = intX * intSubAxisLblIncrement
        ' With zero outside the range, the first tick's pixel position comes from its value
        ' through the base Calc instead of being counted from the zero position.
        subAxisOffset = MyBase.Calc(subAxisOffsetValue)
    End Sub


    ''' <summary>
    ''' Same tick layout as CalcLinearValues, but with no auto adjustment and no call to CalcValues,
    ''' so it uses whatever PEscale and POriginOrdinate are already set.
    ''' </summary>
    Protected Overrides Sub CalcValuesFromExternal(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        intSubAxisLblIncrement = GetSubDY(MinTmp, MaxTmp)
        If intSubAxisLblIncrement = 0 Then Debugger.Break()

        If MaxTmp >= 0 And MinTmp <= 0 Then
            DrawAxis0 = True
            intNumberOfAxis = CInt(1 + Math.Floor(MaxTmp / intSubAxisLblIncrement) - Math.Ceiling(MinTmp / intSubAxisLblIncrement))
            ' With values calculated AXIS0 is always visible (? other way I thinks not)
            intOffsetAxis0 = POriginOrdinate
            intSubAxisIncrement = intSubAxisLblIncrement * PEscale
            subAxisOffsetValue = CSng(Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisLblIncrement)
            subAxisOffset = CSng(intOffsetAxis0 + Math.Ceiling(MinTmp / intSubAxisLblIncrement) * intSubAxisIncrement)
        Else
            intNumberOfAxis = CInt(1 + Math.Floor(MaxTmp / intSubAxisLblIncrement) - Math.Ceiling(MinTmp / intSubAxisLblIncrement))
            intOffsetAxis0 = -1
            DrawAxis0 = False
            intSubAxisIncrement = intSubAxisLblIncrement * PEscale
            Dim intX As Single = CSng(Math.Ceiling(MinTmp / intSubAxisLblIncrement))
            subAxisOffsetValue = intX * intSubAxisLblIncrement
            subAxisOffset = MyBase.Calc(subAxisOffsetValue)
        End If
    End Sub

    '******************************************************************
    ' reDraw the axis manage the variables changing and redefine coefficients
    ' if it is Dynamic
    '******************************************************************
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Implements garviTor.IGraphicsBase.Redraw
        '******************************************************************
        ' Redefine Scaling coefficients if is Dynamic
        '******************************************************************
        If EngineState = LocalEngineState.DynamicNotCalculated Then
            ' Drawing happens only in the DynamicNotCalculated state. The flag keeps repeated
            ' paints from recalculating until a change of geometry or limits clears it.
            If Not blnIsCalculated Then
                CalcLinearValues(Min, Max)
                blnIsCalculated = True
            End If
            DrawLinear(Me, p)
        End If
    End Sub
    '******************************************************************
    ' Method to draw the axis
    '******************************************************************
    Protected Sub DrawLinear(ByVal sender As Object, ByVal p As PaintEventArgs)

        Dim rectX As Single
        Dim rectY As Single
        '******************************************************************
        ' Simplifiers for several use
        '******************************************************************
        Dim Decimales As Integer
        ' One digit count is derived from the full range and reused for every label, so all labels
        ' share one format.
        Decimales = CYSANEX.Math.BVStrMath.CifrasSign(Max, Min)
        Dim Etiqueta As String
        Dim intSize As System.Drawing.Size

        Dim DatRect As Rectangle
        Dim ScreenRect As Rectangle

        If intIsHorizontal Then
            ' The caption sits at the right end under the data area. When the unit is visible, the
            ' caption shifts left by the unit's measured width plus 3 pixels and the unit follows
            ' it 2 pixels to the right.
            If Me.intAxisLabelUnit.Visible Then
                DatRect = intBorders.DataRectangle
                ScreenRect = intBorders.ScreenRectangle
                Dim TmpStrMeas As SizeF = p.Graphics.MeasureString(intAxisLabelUnit.Text, _
                    intAxisLabelUnit.Font)
                intAxisLabel.Location = New Point( _
                    CInt(DatRect.Right - Me.intAxisLabel.Width - TmpStrMeas.Width - 3), _
                    CInt(DatRect.Bottom + 0.5 * Me.intAxisLabel.Height))
                intAxisLabelUnit.Location = New Point( _
                    CInt(intAxisLabel.Location.X + Me.intAxisLabel.Width + 2), _
                    intAxisLabel.Location.Y)
            Else
                DatRect = intBorders.DataRectangle
                ScreenRect = intBorders.ScreenRectangle
                intAxisLabel.Location = New Point( _
                    CInt(DatRect.Right - Me.intAxisLabel.Width), _
                    CInt(DatRect.Bottom + 0.5 * Me.intAxisLabel.Height))
            End If

            ' Tick i is drawn at subAxisOffset plus i pixel steps and labelled with the first
            ' labelled value plus i value steps, so pixel and value advance together; with zero
            ' ticks nothing is drawn.
            For i As Integer = 0 To intNumberOfAxis - 1
                Dim tmpXPos As Single = subAxisOffset + i * intSubAxisIncrement
                'dibuja cada tick
                p.Graphics.DrawLine(PenSubAxis, tmpXPos, intBorders.DataRectangle.Bottom, _
                    tmpXPos, intBorders.DataRectangle.Top)
                Dim XMov As Single = i * intSubAxisLblIncrement + subAxisOffsetValue
                Etiqueta = CYSANEX.Math.BVStrMath.Multiplos(XMov, Decimales)

                intSize = p.Graphics.MeasureString(Etiqueta, intFont).ToSize
                GetLabelsPosition(tmpXPos, rectX, rectY, intSize)
                p.Graphics.DrawString(Etiqueta, intFont, drawBrush, rectX, rectY)
            Next
            ' The solid zero line goes at POriginOrdinate, the screen position of value 0.
            If DrawAxis0 Then
                p.Graphics.DrawLine(PenAxis, POriginOrdinate, DatRect.Bottom, POriginOrdinate, DatRect.Top)
            End If

        Else
            ' Vertical axes put the caption at the top left of the screen rectangle, moved down by
            ' the right border, with the unit stacked 2 pixels below it.
            intAxisLabel.Location = New Point( _
                intBorders.ScreenRectangle.Left + 1, _
                intBorders.ScreenRectangle.Top + intBorders.RightBorder)
            intAxisLabelUnit.Location = New Point( _
                intAxisLabel.Location.X, _
                CInt(intAxisLabel.Location.Y + Me.intAxisLabel.Height + 2))
            ' On a vertical axis, ticks are horizontal lines across the data area at each tick's y
            ' position.
            For i As Integer = 0 To intNumberOfAxis - 1
                Dim tmppospx As Single = subAxisOffset + i * intSubAxisIncrement
                ' Drawing each tick
                p.Graphics.DrawLine(PenSubAxis, intBorders.DataRectangle.Right, tmppospx, intBorders.DataRectangle.Left, tmppospx)
                Dim YMov As Single = i * intSubAxisLblIncrement + subAxisOffsetValue
                Etiqueta = CYSANEX.Math.BVStrMath.Multiplos(YMov, Decimales)
                intSize = p.Graphics.MeasureString(Etiqueta, intFont).ToSize
                GetLabelsPosition(tmppospx, rectX, rectY, intSize)
                p.Graphics.DrawString(Etiqueta, intFont, drawBrush, rectX, rectY)

            Next
            If DrawAxis0 Then
                p.Graphics.DrawLine(PenAxis, intBorders.DataRectangle.Right, POriginOrdinate, _
                    intBorders.DataRectangle.Left, POriginOrdinate)
            End If

        End If
        ' Captions are painted last, so they sit over the ticks.
        intAxisLabel.Redraw(Me, p)
        intAxisLabelUnit.Redraw(Me, p)
    End Sub




    Protected Sub GetLabelsPosition(ByVal AxisPos As Single, _
            ByRef x As Single, ByRef y As Single, ByVal hs As SizeF)
        ' Horizontal axes align x to the tick and y to the band under the data area; vertical ones
        ' align y to the tick and x to the band left of the data area. Example: a 20-pixel-wide
        ' label centered on a tick at 100 starts at x 90. An alignment value that matches no
        ' branch leaves the caller's x or y unchanged.
        If intIsHorizontal Then
            If HAlignment = EHAlignment.alRight Then
                x = AxisPos - hs.Width
            ElseIf HAlignment = EHAlignment.alCenter Then
                x = AxisPos - hs.Width / 2
            ElseIf HAlignment = EHAlignment.alLeft Then
                x = AxisPos
            End If
            If VAlignment = EVAlignment.alBottom Then
                y = intBorders.ScreenRectangle.Bottom - hs.Height - 1
            ElseIf VAlignment = EVAlignment.alCenter Then
                y = intBorders.DataRectangle.Bottom + 0.5 * (intBorders.YLabelsHeight - hs.Height)
            ElseIf VAlignment = EVAlignment.alTop Then
                y = intBorders.DataRectangle.Bottom + 1
            End If
        Else
            If VAlignment = EVAlignment.alBottom Then
                y = AxisPos
            ElseIf VAlignment = EVAlignment.alCenter Then
                y = AxisPos - hs.Height / 2
            ElseIf VAlignment = EVAlignment.alTop Then
                y = AxisPos - hs.Height
            End If
            If HAlignment = EHAlignment.alLeft Then
                x = intBorders.DataRectangle.Left - hs.Width
            ElseIf HAlignment = EHAlignment.alCenter Then
                x = intBorders.DataRectangle.Left - intBorders.XLabelsWidth + (intBorders.XLabelsWidth - hs.Width) * 0.5
            ElseIf HAlignment = EHAlignment.alRight Then
                x = intBorders.ScreenRectangle.Left + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' A linear axis has no value transform, so both unscaled conversions return their input.
    ''' </summary>
    Public Overrides Function UCalcS(ByVal s As Double) As Double Implements IMidRange.IUnScaledCalc.UCalcS
        Return s
    End Function

    Public Overrides Function UInvCalcS(ByVal s As Double) As Double Implements IMidRange.IUnScaledCalc.UInvCalcS
        Return s
    End Function

    ''' <summary>
    ''' Visual Basic lets an event be raised only inside its declaring class, so subclasses report
    ''' errors through RaiseError.
    ''' </summary>
    Public Event OnError(ByVal sender As Object, ByVal errDescription As AxisErrorEventArgs) Implements IFrameAxis.OnError
#Region " Public Overridable Properties "

    Overrides Property AutoScale() As Boolean Implements IFrameAxis.AutoScale
        Get
            Return intAutoScale
        End Get
        Set(ByVal Value As Boolean)
            intAutoScale = Value
            ' Turning auto scale on recomputes immediately through the base's parameterless
            ' CalcInternalValues; turning it off only stores the flag.
            If intAutoScale Then Me.CalcInternalValues()
        End Set
    End Property

#End Region


#Region " Private Functions "
    Protected Sub RaiseError(ByVal sender As Object, ByVal errDescription As AxisErrorEventArgs)
        RaiseEvent OnError(sender, errDescription)
    End Sub

#End Region

End Class
