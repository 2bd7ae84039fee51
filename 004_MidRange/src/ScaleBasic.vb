' Maps values from a data range onto a screen range with a straight line, caching the slope
' (PEscale) and origin (POriginOrdinate) until blnIsCalculated is cleared. A small state machine
' tracks setup: Reset(A, B) records the range and ResetScreen the screen, each moving the state
' forward from EInitializing, and once both are done the state is EReady. Until the range is
' known, the Max and Min getters report 1 and 0. Calc and CalcInv rebuild the cache lazily before
' converting, and Calc sends values of magnitude 1e30 or more to three times a screen limit.
Imports CYSANEX.Math
' Basic Classes and Interfaces for Graphic Objects
Public Class ScaleBasic
    Inherits ScaleBase
    Implements IMidRange.IScale


#Region "Module Variables"
    Protected intSecondMaxValue As Single
    Protected intSecondMinValue As Single
    Protected intScreenMax As Single
    Protected intScreenMin As Single
    Protected intEngineState As LocalEngineState

    ''' <summary>
    ''' Slope and origin cached by CalcInternalValues; read them through Scale and OriginOrdinate so
    ''' the cache is refreshed first.
    ''' </summary>
    Protected PEscale As Single
    Protected POffset As Single
    Protected POriginOrdinate As Single
    Protected intAllowScreenInversion As Boolean = False
#End Region

#Region "Module Enums"
    ''' <summary>
    ''' Only the first five values are distinct; every later name is an alias, so a test against
    ''' IsStatic, Auto or Show matches ERangeReady.
    ''' </summary>
    Public Enum LocalEngineState As Integer
        EInitializing = 0
        EScreenReady = 1
        ERangeReady = 2
        EReady = 3
        EError = 4
        IsDynamic = EInitializing
        DynamicNotCalculated = EScreenReady
        IsStatic = ERangeReady
        StaticToCalculate = EReady
        DisplayReady = EReady
        Auto = ERangeReady
        Show = ERangeReady
        ManualPlus = EReady
        ShowYZero = EReady
    End Enum
#End Region

#Region "Module Init/term"
    Public Overridable Overloads Sub Reset()
        ' Limits start inverted at plus and minus 1e30 and the state returns to EInitializing, so
        ' Max and Min report 1 and 0 until a range is set.
        intMax = -1.0E+30F 'MaxSingle
        intSecondMaxValue = -1.0E+30F 'MaxSingle
        intMin = 1.0E+30F 'MinSingle
        intSecondMinValue = 1.0E+30F 'MinSingle
        intScreenMin = 0
        intScreenMax = 200
        intEngineState = LocalEngineState.EInitializing
        blnIsCalculated = False
    End Sub

    Public Sub New()
        Reset()
        blnIsCalculated = False
    End Sub

#End Region

#Region "Module  properties"

    Public Property AllowScreenInversion() As Boolean
        Get
            Return intAllowScreenInversion
        End Get
        Set(ByVal Value As Boolean)
            intAllowScreenInversion = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this changes only the screen limits and clears blnIsCalculated. Unlike ResetScreen,
    ''' it does not advance the state.
    ''' </summary>
    Public Overridable Property OutputRange() As CYSANEX.Math.RangeF
        Get
            Return New CYSANEX.Math.RangeF(intScreenMax, intScreenMin)
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            intScreenMax = Value.Max
            intScreenMin = Value.Min
            blnIsCalculated = False
        End Set
    End Property

    Public ReadOnly Property ScreenMax() As Single Implements IMidRange.IScale.ScreenMax
        Get
            Return intScreenMax
        End Get
    End Property

    Public ReadOnly Property ScreenMin() As Single Implements IMidRange.IScale.ScreenMin
        Get
            Return intScreenMin
        End Get
    End Property

    Public ReadOnly Property ScreenDY() As Single Implements IMidRange.IScale.ScreenDY
        Get
            Return intScreenMax - intScreenMin
        End Get
    End Property

    Public ReadOnly Property ScreenOffset() As Single Implements IMidRange.IScale.ScreenOffset
        Get
            ' Midpoint of the screen limits; screen 0..200 gives 100.
            Return 0.5F * (intScreenMax + intScreenMin)
        End Get
    End Property

    Public ReadOnly Property SecondMax() As Double
        Get
            Return intSecondMaxValue
        End Get
    End Property

    Public ReadOnly Property SecondMin() As Double
        Get
            Return intSecondMinValue
        End Get
    End Property

    Public Overrides Property Max() As Single
        Get
            ' In EInitializing, EScreenReady and EError the getter returns 1 whatever intMax
            ' holds; the Min getter does the same with 0.
            If intEngineState = LocalEngineState.EReady OrElse intEngineState = LocalEngineState.ERangeReady Then
                If intMax < 1.0E+30 Then
                    Return intMax
                Else
                    Return intSecondMaxValue
                End If
            End If
            Return 1
        End Get
        Set(ByVal Value As Single)
            MyBase.Max = Value
        End Set
    End Property

    Public Overrides Property Min() As Single
        Get
            If intEngineState = LocalEngineState.EReady OrElse intEngineState = LocalEngineState.ERangeReady Then
                If intMin > -1.0E+30 Then
                    Return intMin
                Else
                    Return intSecondMinValue
                End If
            End If
            Return 0
        End Get
        Set(ByVal Value As Single)
            MyBase.Min = Value
        End Set
    End Property

    Public Overridable ReadOnly Property OriginOrdinate() As Single Implements IMidRange.IScale.OriginOrdinate
        Get
            If Not blnIsCalculated Then
                CalcInternalValues()
            End If
            Return POriginOrdinate
        End Get
    End Property

    Public Overridable ReadOnly Property GetDY() As Single Implements IMidRange.IScale.GetDY
        Get
            Return Max - Min
        End Get
    End Property
    ' facilita a leitura, e nao se espera que seja usada no tempo de varredura
    Public Overridable ReadOnly Property Scale() As Single Implements IMidRange.IScale.Scale
        Get
            If Not blnIsCalculated Then
                CalcInternalValues()
            End If
            Return PEscale
        End Get
    End Property

    Public Overridable ReadOnly Property Offset() As Single Implements IMidRange.IScale.Offset
        Get
            ' Midpoint of the data range; range 10..20 gives 15.
            POffset = (Max + Min) / 2
            Return POffset
        End Get
    End Property

    Public Overridable ReadOnly Property ScaledOffset() As Single
        Get
            ' The midpoint times the slope, with no origin added, so it is not the screen position
            ' of the midpoint.
            POffset = 0.5 * (Max + Min) * Scale
            Return POffset
        End Get
    End Property

    Public ReadOnly Property State() As LocalEngineState
        Get
            Return intEngineState
        End Get
    End Property
#End Region

#Region "Module methods"

    ''' <summary>
    ''' Same as the parameterless Reset, except that the screen becomes 0..1 instead of 0..200, and
    ''' it is left unchanged when ResetScreenValues is False.
    ''' </summary>
    Public Overridable Overloads Sub Reset(ByVal ResetScreenValues As Boolean)
        intMax = -1.0E+30F 'MaxSingle
        intSecondMaxValue = -1.0E+30F 'MaxSingle
        intMin = 1.0E+30F 'MinSingle
        intSecondMinValue = 1.0E+30F 'MinSingle
        If ResetScreenValues Then
            intScreenMin = 0
            intScreenMax = 1
        End If
        intEngineState = LocalEngineState.EInitializing
        blnIsCalculated = False
    End Sub

    Public Overrides Sub Reset(ByVal A As Single, ByVal B As Single)
        Assign(A, B)
        ' Scale Screen values
        If intEngineState = LocalEngineState.EScreenReady Then
            intEngineState = LocalEngineState.EReady
        ElseIf intEngineState = LocalEngineState.EInitializing Then
            intEngineState = LocalEngineState.ERangeReady
        End If
        ' SecondMax and SecondMin keep the last range set here; the Max getter falls back to
        ' SecondMax when intMax is at or above 1e30, and Min to SecondMin when intMin is at or
        ' below -1e30.
        intSecondMaxValue = Max
        intSecondMinValue = Min
        blnIsCalculated = False
    End Sub

    Public Overridable Overloads Sub Reset(ByVal A As Single, ByVal B As Single, ByVal ScrMax As Single, ByVal ScrMin As Single) Implements IMidRange.IScale.Reset
        ' Screen first, then range, and the state is then forced to EReady from any state, EError
        ' included; if ResetScreen throws, the range is left as it was.
        ResetScreen(ScrMax, ScrMin)
        Assign(A, B)
        intEngineState = LocalEngineState.EReady
        intSecondMaxValue = Max
        intSecondMinValue = Min
        blnIsCalculated = False
    End Sub

    Public Overridable Overloads Sub ResetScreen(ByVal ScrMax As Integer, ByVal ScrMin As Integer) Implements IMidRange.IScale.ResetScreen
        ' An inverted screen (ScrMin above ScrMax) is refused unless AllowScreenInversion is set;
        ' equal limits pass.
        If Not intAllowScreenInversion AndAlso ScrMin > ScrMax Then
            Debugger.Break()
            Throw New SystemException("Min Value of Screen " & ScrMin & "Must be lower that ScrMax: " & ScrMax)
        End If

        intScreenMin = ScrMin
        intScreenMax = ScrMax
        ' Scale Screen values
        If intEngineState = LocalEngineState.ERangeReady Then
            intEngineState = LocalEngineState.EReady
        ElseIf intEngineState = LocalEngineState.EInitializing Then
            intEngineState = LocalEngineState.EScreenReady
        End If
        blnIsCalculated = False

    End Sub

    ''' <summary>
    ''' Same rules as the Integer overload; Reset passes Single values, so this overload is the one
    ''' it calls, while the Integer overload backs the interface.
    ''' </summary>
    Public Overridable Overloads Sub ResetScreen(ByVal ScrMax As Single, ByVal ScrMin As Single)
        If Not intAllowScreenInversion AndAlso ScrMin > ScrMax Then
            Debugger.Break()
            Throw New SystemException("Min Value of Screen " & ScrMin & "Must be lower that ScrMax: " & ScrMax)
        End If

        intScreenMin = ScrMin
        intScreenMax = ScrMax
        ' Scale Screen values
        If intEngineState = LocalEngineState.ERangeReady Then
            intEngineState = LocalEngineState.EReady
        ElseIf intEngineState = LocalEngineState.EInitializing Then
            intEngineState = LocalEngineState.EScreenReady
        End If
        blnIsCalculated = False

    End Sub


    ''' <summary>
    ''' Example: range 10..20 and screen 0..100 give slope 10 and origin -100, so 15 maps to 50.
    ''' Equal limits use slope 1 and put their value mid-screen.
    ''' </summary>
    Protected Overridable Sub CalcInternalValues()
        If Me.Max = Me.Min Then
            PEscale = 1
            POriginOrdinate = 0.5F * (intScreenMin + intScreenMax) - Me.Max
        Else
            PEscale = (intScreenMax - intScreenMin) / (Me.Max - Me.Min)
            POriginOrdinate = (Me.Max * intScreenMin - Me.Min * intScreenMax) / (Me.Max - Me.Min)
        End If
        blnIsCalculated = True
    End Sub

    Public Overridable Function Calc(ByVal Value As Single) As Single Implements IMidRange.IScale.Calc
        If Not blnIsCalculated Then
            CalcInternalValues()
        End If
        Try
            ' Values of magnitude below 1e30 use the cached line; larger ones, such as the
            ' unset-limit markers, go to three times a screen limit: a large positive value with a
            ' positive slope gives 3 * ScreenMin.
            If System.Math.Abs(Value) < 1.0E+30 Then
                Return Value * PEscale + POriginOrdinate
            ElseIf Math.Sign(Value) * Math.Sign(PEscale) >= 0 Then
                Return (3 * intScreenMin)
            Else
                Return (3 * intScreenMax)
            End If
        Catch ex As System.OverflowException
            If Math.Sign(Value) * Math.Sign(PEscale) >= 0 Then
                Return (3 * intScreenMin)
            Else
                Return (3 * intScreenMax)
            End If
        Catch ex As Exception
            ' Any other failure returns 1e30 instead of throwing.
            Return 1.0E+30
        End Try
    End Function

    Public Overridable Function CalcInv(ByVal Value As Single) As Single Implements IMidRange.IScale.CalcInv
        If Not blnIsCalculated Then
            CalcInternalValues()
        End If
        ' A zero slope has no inverse, so the result is +1e30 or -1e30 depending on which side of
        ' the origin Value lies.
        If PEscale <> 0 Then
            Return (Value - POriginOrdinate) / PEscale
        ElseIf Value > POriginOrdinate Then
            Return 1.0E+30
        Else
            Return -1.0E+30
        End If
    End Function
#End Region

End Class
