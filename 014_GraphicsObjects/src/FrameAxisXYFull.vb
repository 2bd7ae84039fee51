' Turns data values into screen coordinates and draws the grid for an XY frame axis that can be
' linear, logarithmic, decibel or angular (degrees or radians). Every mapping uses the pair
' PEscale and POriginOrdinate (screen = PEscale * u + POriginOrdinate, where u is the value in the
' axis's unit), and these are rebuilt only when blnIsCalculated is false. Setting IsHorizontal or
' a new AxisType clears that flag, and Calc, CalcInv, CalcInvToString and Redraw rebuild the pair
' through CalcInternalValues before they use it. Redraw then chooses DrawLinear, DrawLog or
' DrawDegree by axis type, and DrawLog hands narrow ranges to DrawLogSmall. A log or decibel range
' whose bounds are not both positive turns the axis back to Linear and raises InvalidRange.
Imports System.Drawing
Imports garviTor
Imports MidRange
Imports CYSANEX.Math

Public Class FrameAxisXYFull
    Inherits FrameAxisXY

#Region "Constructores de la Clase"

    ''' <summary>
    ''' New axes start as linear, with degrees as the angle unit.
    ''' </summary>
    Public Sub New(ByVal DrawingRectangle As Rectangle, _
                   ByVal ArrayColors As BVSystemColors)
        MyBase.New(DrawingRectangle, ArrayColors)
        intAxisType = EAxisType.Linear
        intAngleType = EAngleType.Degree
    End Sub


#End Region

#Region "Members"

    ''' <summary>
    ''' Angle unit that Calc and DrawDegree compare with the axis type to decide whether a value
    ''' must be converted between radians and degrees before it is mapped or labelled.
    ''' </summary>
    Protected intAngleType As EAngleType

#End Region

#Region "Propiedades de la Clase"

    Public Property AngleType() As EAngleType
        Get
            Return intAngleType
        End Get
        Set(ByVal Value As EAngleType)
            intAngleType = Value
        End Set
    End Property

    ''' <summary>
    ''' Turning AutoScale on rebuilds the scale at once, and turning it off keeps the current scale
    ''' values.
    ''' </summary>
    Overrides Property AutoScale() As Boolean
        Get
            Return intAutoScale
        End Get
        Set(ByVal Value As Boolean)
            intAutoScale = Value
            If intAutoScale Then
                CalcInternalValues()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Alignments and default labels are reset only when the orientation really changes, but the
    ''' scale is marked stale even when the same value is assigned.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Overrides Property IsHorizontal() As Boolean
        Get
            Return intIsHorizontal
        End Get
        Set(ByVal Value As Boolean)
            Dim Tmp As Boolean
            Tmp = (intIsHorizontal <> Value)
            If Tmp Then
                intIsHorizontal = Value
                If intIsHorizontal Then
                    HAlignment = EHAlignment.Right
                    VAlignment = EVAlignment.TopCenter
                Else
                    VAlignment = EVAlignment.Bottom
                    HAlignment = EHAlignment.Left
                End If
                UseDefaultLabels()
            End If
            blnIsCalculated = False
        End Set
    End Property

    ''' <summary>
    ''' Assigning the current type does nothing. A switch to a log or decibel type while Min &lt;= 0
    ''' only sends an error message and keeps the old type. An accepted change marks the scale stale
    ''' and raises a data change for all scales.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Overrides Property AxisType() As EAxisType
        Get
            Return intAxisType
        End Get
        Set(ByVal Value As EAxisType)
            If intAxisType <> Value Then
                If Value = EAxisType.DeciBell Or Value = EAxisType.Logarithmic Then
                    If Min <= 0 Then
                        RaiseSendMessage(Me, New garviTor.MessageEventArgs("In Logaritmic Scales Minimum value must be grater than 0", garviTor.MessageEventArgs.EMessageType.Error))
                        Exit Property
                    End If
                End If
                intAxisType = Value
                blnIsCalculated = False
                Me.OnDataChange(Me, New IMidRange.ScaleEventArgs(IMidRange.ScaleEnum.All))
            End If
        End Set
    End Property
#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Text form of CalcInv, computed directly from PEscale and POriginOrdinate. Example for a log
    ''' axis with PEscale 200 and POriginOrdinate -200: Value 200 gives 10 ^ ((200 + 200) / 200) =
    ''' "100". Decibel results get a "dB" suffix. A zero PEscale returns 1E+30 (and -1E+30 for log
    ''' or decibel when the offset is not positive) in place of a value. Angular types return "" and
    ''' break into an attached debugger.
    ''' </summary>
    Public Function CalcInvToString(ByRef Value As Single) As String
        Dim b As Boolean
        If Not blnIsCalculated Then CalcInternalValues()
        If intAxisType = EAxisType.Linear Then
            b = PEscale <> 0
            If b Then
                Return CStr((Value - POriginOrdinate) / PEscale)
            Else
                Return CStr(1.0E+30)
            End If
        ElseIf intAxisType = EAxisType.Logarithmic Then
            b = PEscale <> 0
            If b Then
                Return CStr(10 ^ ((Value - POriginOrdinate) / PEscale))
            Else
                b = ((Value - POriginOrdinate) > 0)
                If b Then
                    Return CStr(1.0E+30)
                Else
                    Return CStr(-1.0E+30)
                End If
            End If
        ElseIf intAxisType = EAxisType.DeciBell Then
            b = PEscale <> 0
            If b Then
                Return CStr(10 ^ ((Value - POriginOrdinate) / PEscale / 20)) & "dB"
            Else
                b = (Value - POriginOrdinate) > 0
                If b Then
                    Return CStr(1.0E+30) & "dB"
                Else
                    Return CStr(-1.0E+30) & "dB"
                End If
            End If
        Else
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Maps a screen coordinate back to a data value by undoing Calc: linear, radian and other
    ''' types use the base inverse with no angle conversion, log inverts the power of ten, and
    ''' decibel also divides the exponent by 20. A zero PEscale gives the ±1E+30 sentinels.
    ''' </summary>
    Public Overrides Function CalcInv(ByVal Value As Single) As Single
        If Not blnIsCalculated Then CalcInternalValues()
        If intAxisType = EAxisType.Linear Then
            Return MyBase.CalcInv(Value)
        ElseIf intAxisType = EAxisType.Logarithmic Then
            If PEscale <> 0 Then
                Return 10 ^ ((Value - POriginOrdinate) / PEscale)
            Else
                If (Value - POriginOrdinate) > 0 Then
                    Return 1.0E+30
                Else
                    Return -1.0E+30
                End If
            End If
        ElseIf intAxisType = EAxisType.DeciBell Then
            If PEscale <> 0 Then
                Return 10 ^ ((Value - POriginOrdinate) / PEscale / 20)
            Else
                If (Value - POriginOrdinate) > 0 Then
                    Return 1.0E+30
                Else
                    Return -1.0E+30
                End If
            End If
        ElseIf intAxisType = EAxisType.Radians Then
            Return MyBase.CalcInv(Value)
        Else
            Return MyBase.CalcInv(Value)
        End If
    End Function

    ''' <summary>
    ''' Maps a data value to a screen coordinate, rebuilding the scale first when it is stale.
    ''' </summary>
    Public Overrides Function Calc(ByVal Value As Single) As Single
        If Not blnIsCalculated Then
            CalcInternalValues()
        End If
        If Single.IsInfinity(Value) Then
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        Else
            If intAxisType = EAxisType.Linear Then
                Return MyBase.Calc(Value)
            ElseIf intAxisType = EAxisType.Logarithmic Then
                ' Log10 is undefined for values <= 0, so they map to -1E+30, far outside any
                ' drawing area. Example: with PEscale 200 and POriginOrdinate -200, the value 100
                ' maps to 200 * 2 - 200 = 200.
                If Value > 0 Then
                    Return PEscale * System.Math.Log10(Value) + POriginOrdinate
                Else
                    Return -1.0E+30
                End If
            ElseIf intAxisType = EAxisType.DeciBell Then
                ' The absolute value is taken first, so -5 and 5 land on the same coordinate.
                Return (((BVMathFunctions.DeciBell(Math.Abs(Value))) * PEscale + POriginOrdinate))
            ElseIf intAxisType = EAxisType.Radians Then
                ' A radians axis maps its value unchanged when the angle unit is Radians, and
                ' otherwise converts it with Rad2Degree first.
                If intAngleType = EAngleType.Radians Then
                    Return MyBase.Calc(Value)
                Else
                    Return MyBase.Calc(BVMathFunctions.Rad2Degree(Value))
                End If
            Else
                ' Degree and other axis types reach this branch: with a Radians angle unit the
                ' value goes through Degree2Rad before the base mapping.
                If intAngleType = EAngleType.Radians Then
                    Return MyBase.Calc(BVMathFunctions.Degree2Rad(Value))
                Else
                    Return MyBase.Calc(Value)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Lays a linear scale over the decibel images of both bounds, so that Calc's DeciBell(|v|) *
    ''' PEscale + POriginOrdinate spans the same screen range. With a non-positive bound the axis
    ''' type itself becomes Linear, so later Calc and Redraw calls treat it as linear until AxisType
    ''' is set again.
    ''' </summary>
    Protected Sub CalcDecibellValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        If MinTmp > 0 And MaxTmp > 0 Then
            CalcLinearValues(BVMathFunctions.DeciBell(MinTmp), BVMathFunctions.DeciBell(MaxTmp))
        Else
            intAxisType = EAxisType.Linear
            CalcLinearValues(MinTmp, MaxTmp)
            RaiseError(Me, New AxisErrorEventArgs(CommonAxisErrors.InvalidRange, "Invalid Range for Logaritmic Scale"))
        End If
    End Sub

    ''' <summary>
    ''' PEscale is the screen span per decade, and POriginOrdinate is chosen so that MinTmp lands on
    ''' intScreenMin. Example: screen 0..400, MinTmp 10, MaxTmp 1000 gives Log10(100) = 2, PEscale =
    ''' 200, POriginOrdinate = 0 - 200 * 1 = -200, and MaxTmp then maps to 200 * 3 - 200 = 400.
    ''' </summary>
    Protected Sub CalcLogValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        If MinTmp > 0 And MaxTmp > 0 Then
            PEscale = (intScreenMax - intScreenMin) / System.Math.Log10(MaxTmp / MinTmp)
            POriginOrdinate = intScreenMin - PEscale * System.Math.Log10(MinTmp)
        Else
            intAxisType = EAxisType.Linear
            CalcLinearValues(MinTmp, MaxTmp)
            RaiseError(Me, New AxisErrorEventArgs(CommonAxisErrors.InvalidRange, "Invalid Range for Logaritmic Scale"))
        End If
    End Sub

    ''' <summary>
    ''' Same dispatch as the parameterless CalcInternalValues, but for explicit bounds and with
    ''' Degree handled first. It sets blnIsCalculated even after a log or decibel fallback to
    ''' Linear.
    ''' </summary>
    Protected Overloads Sub CalcInternalValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        If intAxisType = EAxisType.Degree Then
            CalcLinearValues(BVMathFunctions.Rad2Degree(MinTmp, True), BVMathFunctions.Rad2Degree(MaxTmp, True))
        ElseIf intAxisType = EAxisType.Logarithmic Then
            CalcLogValues(MinTmp, MaxTmp)
        ElseIf intAxisType = EAxisType.DeciBell Then
            CalcDecibellValues(MinTmp, MaxTmp)
        Else
            CalcLinearValues(MinTmp, MaxTmp)
        End If
        blnIsCalculated = True
    End Sub

    ''' <summary>
    ''' Rebuilds the scale from bounds supplied from outside. For a logarithmic axis nothing is
    ''' recomputed here, yet the flag is still set, so the previous PEscale and POriginOrdinate stay
    ''' in use until the flag is cleared again. Decibel bounds are passed as DeciBell of their
    ''' absolute values.
    ''' </summary>
    Protected Overrides Sub CalcValuesFromExternal(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        If intAxisType = EAxisType.Linear Then
            MyBase.CalcValuesFromExternal(MinTmp, MaxTmp)
        ElseIf intAxisType = EAxisType.Logarithmic Then
            ' Continue
        ElseIf intAxisType = EAxisType.DeciBell Then
            MyBase.CalcValuesFromExternal(BVMathFunctions.DeciBell(Math.Abs(MinTmp)), _
                                                    BVMathFunctions.DeciBell(Math.Abs(MaxTmp)))
        Else
            MyBase.CalcValuesFromExternal(MinTmp, MaxTmp)
        End If
        blnIsCalculated = True
    End Sub

    ''' <summary>
    ''' Rebuilds the scale from the current Min and Max. The log and decibel helpers can switch the
    ''' axis to Linear as a side effect. Radians and Linear both use CalcLinearValues. Degree also
    ''' calls CalcValues after the linear values are set.
    ''' </summary>
    Protected Overrides Sub CalcInternalValues()
        If intAxisType = EAxisType.Logarithmic Then
            CalcLogValues(Min, Max)
        ElseIf intAxisType = EAxisType.DeciBell Then
            CalcDecibellValues(Min, Max)
        ElseIf intAxisType = EAxisType.Degree Then
            CalcLinearValues(BVMathFunctions.Rad2Degree(Min, False), BVMathFunctions.Rad2Degree(Max, False))
            CalcValues(Min, Max)
        Else
            CalcLinearValues(Min, Max)
        End If
        blnIsCalculated = True
    End Sub

    ''' <summary>
    ''' Nothing is drawn until the engine state is DisplayReady. Decibel axes use DrawLinear because
    ''' their scale is linear over decibel values. Every type other than Linear, Logarithmic and
    ''' DeciBell, such as Degree and Radians, goes to DrawDegree.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        If intEngineState = LocalEngineState.DisplayReady Then
            If Not blnIsCalculated Then
                CalcInternalValues()
                blnIsCalculated = True
            End If
            If intAxisType = EAxisType.Linear Then
                DrawLinear(sender, p)
            ElseIf intAxisType = EAxisType.Logarithmic Then
                DrawLog(sender, p)
            ElseIf intAxisType = EAxisType.DeciBell Then
                DrawLinear(sender, p)
            Else
                DrawDegree(sender, p)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a log grid with a line at each k * 10^i (k from 1 to 9) between the orders that Order
    ''' returns for the values at the two screen ends. When Order2 does not exceed Order1,
    ''' DrawLogSmall draws instead. The axis title and unit are placed first and redrawn last, so
    ''' they sit over the grid.
    ''' </summary>
    Protected Sub DrawLog(ByVal sender As Object, _
                          ByVal p As System.Windows.Forms.PaintEventArgs)

        Dim i As Integer, J As Integer, b1 As Boolean, k As Integer, label As String
        Dim Order1 As Integer, Order2 As Integer
        Dim xp As Single, yp As Single
        Dim j1 As Single, k1 As Single, l1 As Single
        Dim SizeLabel As SizeF, SizeRes As SizeF

        ' Both orders come from CalcInv, so they depend on a scale already built by Redraw.
        Order1 = BVMathFunctions.Order(CalcInv(intScreenMin))
        Order2 = BVMathFunctions.Order(CalcInv(intScreenMax))
        SizeLabel = p.Graphics.MeasureString(intAxisLabel.Text, _
                                             intAxisLabel.Font)
        If intIsHorizontal Then
            If intAxisLabelUnit.Visible Then
                SizeRes = p.Graphics.MeasureString(intAxisLabelUnit.Text, _
                                                 intAxisLabelUnit.Font)
                ' Horizontal titles are right-aligned under the data area and leave room for the
                ' unit text, which follows 2 pixels to the right.
                intAxisLabel.Location = New Point(intBorders.DataRectangle.Right - SizeLabel.Width - SizeRes.Width - 2, _
                                                                                intBorders.DataRectangle.Bottom + SizeLabel.Height * 0.5)
            Else
                intAxisLabel.Location = New Point(intBorders.DataRectangle.Right - SizeLabel.Width, _
                                                                    intBorders.DataRectangle.Bottom + SizeLabel.Height * 0.5)
            End If
            intAxisLabelUnit.Location = New Point(intAxisLabel.Location.X + SizeLabel.Width + 2, intAxisLabel.Location.Y)
        Else
            intAxisLabel.Location = New Point(1, intBorders.ScreenRectangle.Top + intBorders.RightBorder)
            intAxisLabelUnit.Location = New Point(intAxisLabel.Location.X, intAxisLabel.Location.Y + SizeLabel.Height + 1)
        End If

        If Order2 > Order1 Then
            b1 = False
            J = CYSANEX.Math.BVStrMath.CifrasSign(Max, Min)
            ' The first decade starts at the first multiple at or above Min. For example, if
            ' Order1 is 1 and Min is 30, k starts at 3 and the first line is at 30.
            k = Math.Ceiling(Min / 10 ^ Order1)
            If intIsHorizontal Then
                For i = Order1 To Order2
                    Do
                        k1 = 10 ^ i * k
                        j1 = PEscale * System.Math.Log10(k1) + POriginOrdinate
                        ' Exit For leaves both loops once a line would pass the right edge, so the
                        ' rest of the decades are skipped.
                        If j1 >= intBorders.DataRectangle.Right Then Exit For

                        ' Decade lines (k = 1) use the main pen, and the multiples in between use
                        ' the sub pen.
                        If k = 1 Then
                            p.Graphics.DrawLine(PenAxis, j1, _
                                                intBorders.DataRectangle.Bottom, _
                                                j1, intBorders.DataRectangle.Top)
                        Else
                            p.Graphics.DrawLine(PenSubAxis, j1, _
                                                intBorders.DataRectangle.Bottom, _
                                                j1, intBorders.DataRectangle.Top)
                        End If

                        label = CYSANEX.Math.BVStrMath.Multiplos(k1, J)
                        SizeLabel = p.Graphics.MeasureString(label, intFont)
                        GetLabelsPosition(j1, xp, yp, SizeLabel)
                        ' Decade labels are always drawn and clear the skip flag. l1 records the
                        ' right edge of the last label drawn. An intermediate label is drawn only
                        ' if it starts after l1 and nothing in this decade has been skipped yet,
                        ' so after the first overlap the rest of the decade stays unlabelled.
                        If k = 1 Then
                            p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                            b1 = False
                            l1 = xp + SizeLabel.Width
                        ElseIf l1 < xp And Not b1 Then
                            l1 = xp + SizeLabel.Width
                            p.Graphics.DrawString(label, intFont, SubAxisBrush, xp, yp)
                        Else
                            b1 = True
                        End If
                        k += 1
                    Loop While k < 10

                    ' Decades after the first start again at 1 * 10^i.
                    k = 1
                Next
            Else
                For i = Order1 To Order2
                    Do
                        k1 = 10 ^ i * k
                        j1 = PEscale * System.Math.Log10(k1) + POriginOrdinate
                        ' On a vertical axis, larger values sit higher, so the loops end once a
                        ' line reaches the top edge.
                        If j1 <= intBorders.DataRectangle.Top Then Exit For

                        If k = 1 Then
                            p.Graphics.DrawLine(PenAxis, intBorders.DataRectangle.Right, j1, intBorders.DataRectangle.Left, j1)
                        Else
                            p.Graphics.DrawLine(PenSubAxis, intBorders.DataRectangle.Right, j1, intBorders.DataRectangle.Left, j1)
                        End If

                        label = CYSANEX.Math.BVStrMath.Multiplos(k1, J)
                        SizeLabel = p.Graphics.MeasureString(label, intFont)
                        GetLabelsPosition(j1, xp, yp, SizeLabel)
                        ' l1 = 0 means nothing has been drawn yet, so the first label is always
                        ' drawn. Here l1 is the upper edge of the last label, and a label is drawn
                        ' only below it. Unlike the horizontal branch, intermediate labels here
                        ' use drawBrush.
                        If k = 1 Or l1 = 0 Then
                            p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                            b1 = False
                            l1 = yp - SizeLabel.Height
                        ElseIf l1 > yp And Not b1 Then
                            l1 = yp - SizeLabel.Height
                            p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                        Else
                            b1 = True
                        End If
                        k += 1
                    Loop While k < 10

                    ' Same reset as the horizontal branch: the next decade starts at k = 1.
                    k = 1
                Next
            End If
        Else
            DrawLogSmall(sender, p)
        End If
        intAxisLabel.Redraw(Me, p)
        intAxisLabelUnit.Redraw(Me, p)
    End Sub

    ''' <summary>
    ''' Grid for ranges inside one order of magnitude, using linear steps of k1 = 10^Order(Max -
    ''' Min) / 10 that start from the floored value at the screen minimum. A line is drawn every k2
    ''' steps, and the block restarts every 10 steps until the value at the screen maximum is
    ''' reached.
    ''' </summary>
    Private Sub DrawLogSmall(ByVal sender As Object, _
                             ByVal p As System.Windows.Forms.PaintEventArgs)
        Dim i As Integer, J As Integer
        Dim L1 As Single
        Dim k1 As Single, j1 As Single
        Dim xp As Single, yp As Single, k2 As Single
        Dim size As SizeF, label As String
        Dim lmin As Single, lmax As Single

        lmin = CalcInv(intScreenMin)
        lmin = Math.Floor(lmin)
        lmax = CalcInv(intScreenMax)
        k1 = BVMathFunctions.Order(Max - Min)

        k1 = (10 ^ k1) / 10
        i = Math.Ceiling(lmin / 10 ^ lmin) - 1
        j1 = lmin
        k2 = 1
        J = BVStrMath.CifrasSign(lmax, lmin)

        If intIsHorizontal Then
            ' Ejes horizontales
            Do
                size = p.Graphics.MeasureString("0000", intFont)
                ' k2 first holds how many "0000"-wide labels fit in 10 steps, then becomes the
                ' stride between labelled lines. Example: 10 steps over 300 px with 30 px labels
                ' gives 10, so every step is drawn, while 120 px gives 4 and a stride of 5.
                k2 = System.Math.Abs(Calc(lmin + 10 * k1) - Calc(lmin))
                k2 = k2 / size.Width
                If k2 < 2 Then
                    k2 = 10
                ElseIf k2 < 5 Then
                    k2 = 5
                ElseIf k2 < 10 Then
                    k2 = 2
                Else
                    k2 = 1
                End If
                Do
                    L1 = PEscale * System.Math.Log10(j1) + POriginOrdinate
                    ' Values left of the data area are stepped over but not drawn. Drawing stops
                    ' by value (j1 >= lmax) rather than by pixel position.
                    If L1 > intBorders.DataRectangle.Left Then
                        label = CYSANEX.Math.BVStrMath.Multiplos(j1, J)
                        size = p.Graphics.MeasureString(label, intFont)
                        GetLabelsPosition(L1, xp, yp, size)
                        ' The first mark of each block of 10 steps gets the main pen and brush,
                        ' and the other marks get the sub styles.
                        If i = 0 Then
                            p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                            p.Graphics.DrawLine(PenAxis, L1, intBorders.DataRectangle.Bottom, L1, intBorders.DataRectangle.Top)
                        Else
                            p.Graphics.DrawString(label, intFont, SubAxisBrush, xp, yp)
                            p.Graphics.DrawLine(PenSubAxis, L1, intBorders.DataRectangle.Bottom, L1, intBorders.DataRectangle.Top)
                        End If
                    End If

                    i = i + k2
                    j1 = lmin + i * k1

                    If j1 >= lmax Then
                        Exit Sub
                    End If
                Loop While i < 10

                lmin = lmin + 10 * k1
                i = 0
            Loop While j1 < lmax
        Else
            ' Ejes verticales
            size = p.Graphics.MeasureString("0000", intFont)
            Do
                ' Vertical spacing is judged by label height, with thresholds 10 and 20 and a
                ' stride of at most 5. A size measured for a label inside the loop replaces the
                ' "0000" size used by the next block.
                k2 = System.Math.Abs(Calc(lmin + 10 * k1) - Calc(lmin))
                k2 = k2 / size.Height
                If k2 < 10 Then
                    k2 = 5
                ElseIf k2 < 20 Then
                    k2 = 2
                Else
                    k2 = 1
                End If
                Do
                    L1 = PEscale * System.Math.Log10(j1) + POriginOrdinate
                    ' Only marks above the bottom edge of the data area are drawn.
                    If L1 < intBorders.DataRectangle.Bottom Then
                        label = CYSANEX.Math.BVStrMath.Multiplos(j1, J)

                        size = p.Graphics.MeasureString(label, intFont)
                        GetLabelsPosition(L1, xp, yp, size)

                        If i = 0 Then
                            p.Graphics.DrawLine(PenAxis, intBorders.DataRectangle.Right, L1, intBorders.DataRectangle.Left, L1)
                            p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                        Else
                            p.Graphics.DrawString(label, intFont, SubAxisBrush, xp, yp)
                            p.Graphics.DrawLine(PenSubAxis, intBorders.DataRectangle.Right, L1, intBorders.DataRectangle.Left, L1)
                        End If
                    End If

                    i = i + k2
                    j1 = lmin + i * k1
                    If j1 >= lmax Then
                        Exit Sub
                    End If
                Loop While i < 10

                i = 0
                lmin = lmin + 10 * k1
            Loop While j1 < lmax
        End If
    End Sub

    ''' <summary>
    ''' Draws an evenly spaced grid for angle axes from intNumberOfAxis, subAxisOffset,
    ''' intSubAxisIncrement, intSubAxisLblIncrement and subAxisOffsetValue, which are not computed
    ''' here. Degree axes get numeric labels in intFont. Other types try radian text from
    ''' DegreeToRadianString in a Symbol font and fall back to the numeric form when it returns "".
    ''' The Symbol font is created on each call and disposed at the end.
    ''' </summary>
    Protected Sub DrawDegree(ByVal sender As Object, _
                             ByVal p As System.Windows.Forms.PaintEventArgs)
        Dim J As Integer, L1 As Single, i As Integer, label As String
        Dim xp As Single, yp As Single

        Dim SizeLabel As SizeF
        ' Digit count for Multiplos, derived from the Max and Min bounds.
        J = CYSANEX.Math.BVStrMath.CifrasSign(Max, Min)
        Dim selectionFont As New Font("Symbol", 10)

        SizeLabel = p.Graphics.MeasureString(intAxisLabel.Text, _
                                               intAxisLabel.Font)
        If intIsHorizontal Then
            If intAxisLabelUnit.Visible Then
                Dim sizeRes As SizeF = p.Graphics.MeasureString(intAxisLabelUnit.Text, _
                                               intAxisLabelUnit.Font)
                ' With a visible unit, the title is shifted left by the unit width plus a 3-pixel
                ' gap so both fit before the right edge. Without one, the unit location is left as
                ' it was.
                intAxisLabel.Location = New Point(intBorders.DataRectangle.Right - SizeLabel.Width - sizeRes.Width - 3, _
                                                        intBorders.DataRectangle.Bottom + SizeLabel.Height * 0.5)
                intAxisLabelUnit.Location = New Point(intAxisLabel.Location.X + SizeLabel.Width + 2, intAxisLabel.Location.Y)
            Else
                intAxisLabel.Location = New Point(intBorders.DataRectangle.Right - SizeLabel.Width, _
                                                                    intBorders.DataRectangle.Bottom + SizeLabel.Height * 0.5)
            End If
            For i = 0 To intNumberOfAxis - 1
                L1 = subAxisOffset + i * intSubAxisIncrement
                p.Graphics.DrawLine(PenSubAxis, L1, intBorders.DataRectangle.Bottom, L1, _
                                    intBorders.DataRectangle.Top)

                ' yp first holds the label's data value, and GetLabelsPosition then overwrites it
                ' with the screen position.
                yp = intSubAxisLblIncrement * i + subAxisOffsetValue
                If intAxisType = EAxisType.Degree Then
                    label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                Else
                    ' The horizontal branch converts the value with Rad2Degree before asking for
                    ' radian text.
                    label = CYSANEX.Math.BVStrMath.DegreeToRadianString((BVMathFunctions.Rad2Degree(yp)))
                    If label = "" Then
                        label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                    End If
                End If
                If intAxisType = EAxisType.Degree Then
                    SizeLabel = p.Graphics.MeasureString(label, intFont)
                Else
                    SizeLabel = p.Graphics.MeasureString(label, selectionFont)
                End If


                GetLabelsPosition(L1, xp, yp, SizeLabel)
                If intAxisType = EAxisType.Degree Then
                    p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                Else
                    p.Graphics.DrawString(label, selectionFont, drawBrush, xp, yp)
                End If
            Next
            ' Draws Axis 0
            If DrawAxis0 Then
                ' The zero line is drawn at POriginOrdinate, the screen coordinate of value zero.
                p.Graphics.DrawLine(PenAxis, POriginOrdinate, intBorders.DataRectangle.Bottom, _
                                            POriginOrdinate, intBorders.DataRectangle.Top)
            End If
        Else
            intAxisLabel.Location = New Point(1, intBorders.ScreenRectangle.Top + intBorders.RightBorder)
            intAxisLabelUnit.Location = New Point(intAxisLabel.Location.X, intAxisLabel.Location.Y + SizeLabel.Height + 2)
            For i = 0 To intNumberOfAxis - 1
                L1 = subAxisOffset + i * intSubAxisIncrement
                p.Graphics.DrawLine(PenSubAxis, intBorders.DataRectangle.Right, L1, _
                                    intBorders.DataRectangle.Left, L1)
                yp = i * intSubAxisLblIncrement + subAxisOffsetValue

                ' In the vertical branch the label depends on both the angle unit and the axis
                ' type. Only a radians axis with a Radians angle unit asks for radian text, and it
                ' passes yp without conversion. A numeric result is reformatted with Multiplos,
                ' and an empty result falls back to the plain value.
                If intAngleType = EAngleType.Degree And intAxisType = EAxisType.Degree Then
                    label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                ElseIf intAngleType = EAngleType.Radians And intAxisType = EAxisType.Radians Then
                    label = CYSANEX.Math.BVStrMath.DegreeToRadianString(yp)
                    If IsNumeric(label) Then
                        label = CYSANEX.Math.BVStrMath.Multiplos(CDbl(label), J)
                    ElseIf label = "" Then
                        label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                    End If
                ElseIf intAngleType = EAngleType.Degree And intAxisType = EAxisType.Radians Then
                    label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                Else
                    label = CYSANEX.Math.BVStrMath.Multiplos(yp, J)
                End If
                ' Sizes are measured in the same font that is used to draw, so GetLabelsPosition
                ' centres each label correctly.
                If intAxisType = EAxisType.Degree Then
                    SizeLabel = p.Graphics.MeasureString(label, intFont)
                Else
                    SizeLabel = p.Graphics.MeasureString(label, selectionFont)
                End If

                GetLabelsPosition(L1, xp, yp, SizeLabel)
                If intAxisType = EAxisType.Degree Then
                    p.Graphics.DrawString(label, intFont, drawBrush, xp, yp)
                Else
                    p.Graphics.DrawString(label, selectionFont, drawBrush, xp, yp)
                End If
            Next
            ' Draws Axis 0
            If DrawAxis0 Then
                p.Graphics.DrawLine(PenAxis, intBorders.DataRectangle.Right, POriginOrdinate, _
                                                intBorders.DataRectangle.Left, POriginOrdinate)
            End If
        End If

        intAxisLabel.Redraw(Me, p)
        intAxisLabelUnit.Redraw(Me, p)
        selectionFont.Dispose()
    End Sub
#End Region

#Region "Metodos"

    ''' <summary>
    ''' For angle axes, picks the grid step from the span in fixed tiers. For example, a span of 100
    ''' gives 30 and a span of 300 gives 90. Spans up to 30, and every non-angle type, use the base
    ''' rule.
    ''' </summary>
    Protected Overrides Function GetSubDY(ByVal mintmp As Single, ByVal maxtmp As Single) As Single
        If Not intAxisType = EAxisType.Degree And Not intAxisType = EAxisType.Radians Then
            Return MyBase.GetSubDY(mintmp, maxtmp)
        End If

        Dim l As Single = System.Math.Abs(maxtmp - mintmp)
        If l <= 30 Then
            Return MyBase.GetSubDY(mintmp, maxtmp)
        ElseIf l < 80 Then
            Return 15
        ElseIf l < 160 Then
            Return 30
        ElseIf l < 240 Then
            Return 45
        ElseIf l < 500 Then
            Return 90
        ElseIf l < 1000 Then
            Return 180
        ElseIf l < 2000 Then
            Return 360
        ElseIf (l > 1.0E+30) Then
            Return 360
        Else
            ' Spans of 2000 and up (but not above 1E+30) get a multiple of 360 for each full 1800.
            ' For example, 5000 \ 1800 = 2, which gives 720.
            Dim L2 As Integer = l \ 1800
            Return L2 * 360
        End If
    End Function

    ''' <summary>
    ''' Converts a data value into the unit the scale is linear in: DeciBell for decibel axes, Log10
    ''' for log axes, and unchanged otherwise. UInvCalcS must stay its inverse.
    ''' </summary>
    Public Overrides Function UCalcS(ByVal s As Double) As Double
        If intAxisType = EAxisType.DeciBell Then
            Return BVMathFunctions.DeciBell(s)
        ElseIf intAxisType = EAxisType.Logarithmic Then
            Return System.Math.Log10(s)
        Else
            Return s
        End If
    End Function

    ''' <summary>
    ''' Inverse of UCalcS: InvDeciBell for decibel axes, Exp10 for log axes, and identity otherwise.
    ''' </summary>
    Public Overrides Function UInvCalcS(ByVal s As Double) As Double
        If intAxisType = EAxisType.DeciBell Then
            Return BVMathFunctions.InvDeciBell(s)
        ElseIf intAxisType = EAxisType.Logarithmic Then
            Return BVMathFunctions.Exp10(s)
        Else
            Return s
        End If
    End Function

#End Region

End Class
