' Translates a value in two stages: intScale maps the input range onto its own screen span of
' 0..100, then a gamma curve is applied (power for positive Gamma, root for negative, identity for
' zero) and the constants cteA and cteB place the result on intScale2's output range.
' UpdateConstants must run after any change to gamma or to either range, and every setter here
' calls it. Inputs outside the input range either widen that range or are clamped, depending on
' intEOver.
Imports CYSANEX.Math
Public Class ScaleTranslator

    Public Enum EOver
        Update
        Clamp
    End Enum

#Region "Module VARIABLES"
    Protected intGamma As Integer = 0 ' Gamma
    Protected cteA As Single ' aux. variable
    Protected cteB As Single ' aux. variable
    Protected intScale As ScaleBasic ' scale entity
    Protected intScale2 As ScaleBasic
    Protected intEOver As EOver ' behavior when input is over limits
#End Region

#Region "Module INIT/TERM"
    Public Sub New()
        intScale = New ScaleBasic
        intScale2 = New ScaleBasic
        intScale.Reset(100, 0, 100, 0)
        intScale2.Reset(100, 0, 100, 0)
        UpdateConstants()
    End Sub
#End Region

#Region "Module Properties"

    Public Property Gamma() As Integer
        Get
            Return intGamma
        End Get
        Set(ByVal Value As Integer)
            If intGamma <> Value Then
                ' Gamma is held within -10..10, so 15 becomes 10.
                If Value > 10 Then
                    intGamma = 10
                ElseIf Value < -10 Then
                    intGamma = -10
                Else
                    intGamma = Value
                End If
                UpdateConstants()
            End If
        End Set
    End Property

    Public Property InputRange() As RangeF
        Get
            Return intScale.Range
        End Get
        Set(ByVal Value As RangeF)
            intScale.Range = Value
            UpdateConstants()
        End Set
    End Property

    Public Property OutputRange() As CYSANEX.Math.RangeF
        Get
            Return intScale2.OutputRange
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            intScale2.OutputRange = Value
            UpdateConstants()
        End Set
    End Property
#End Region

#Region "Module METHODS"

    Public Sub Reset(ByVal A As Single, ByVal B As Single)
        intScale.Range = New RangeF(A, B)
        UpdateConstants()
    End Sub

    Protected Overridable Sub SetMin(ByVal Newmin As Single)
        intScale.Min = Newmin
        UpdateConstants()
    End Sub

    Protected Overridable Sub SetMax(ByVal Newmax As Single)
        intScale.Max = Newmax
        UpdateConstants()
    End Sub

    Protected Sub UpdateConstants()
        Dim TmpSngl As Double = intFunctionBase(intScale.ScreenMax)

        ' The constants send f(ScreenMax) to intScale2.ScreenMax and f(ScreenMin) to dx below it.
        ' With Gamma 2 and screen 0..100, f gives 10000 and 0, so cteA is dx/10000, and an input
        ' at screen 50 (f = 2500) lands a quarter of dx above the low end.
        cteA = intScale2.OutputRange.dx / (TmpSngl - intFunctionBase(intScale.ScreenMin))
        cteB = intScale2.ScreenMax - TmpSngl * cteA
    End Sub

    Protected Function intFunctionBase(ByVal x As Single) As Single
        If intGamma = 0 Then
            Return x
        ElseIf intGamma > 0 Then
            Return (x ^ intGamma)
        Else ' intGamma<0
            Return x ^ (1 / (-intGamma))
        End If
    End Function

    Public Function Calc(ByVal x As Single) As Single

        ' intEOver starts as Update, the enum's first value, so an input above Max widens the
        ' range to include it and returns the top of the output screen at once.
        If x > intScale.Max Then
            If intEOver = EOver.Update Then
                SetMax(x)
                Return intScale2.ScreenMax
            ElseIf intEOver = EOver.Clamp Then
                Return intScale2.ScreenMax
            End If
        ElseIf x < intScale.Min Then
            If intEOver = EOver.Update Then
                SetMin(x)
                Return intScale2.ScreenMin
            ElseIf intEOver = EOver.Clamp Then
                Return intScale2.ScreenMin
            End If
        End If
        Dim intTmpValue As Double = intScale.Calc(x)
        Return (cteA * intFunctionBase(intTmpValue) + cteB)

    End Function
#End Region

End Class
