''' <summary>
''' Stores real samples and evaluates them as a function of a real argument; a complex argument uses
''' only its real part. The scale set through DefinitionRange turns the argument into a fractional
''' sample index. Discrete mode rounds that index to one sample. Continuous mode returns the sample
''' at a whole index and otherwise averages the two neighbours. Out-of-range indices wrap when
''' IsPeriodic is set and otherwise yield Nothing.
''' </summary>
Public Class RealArrayFunction
    Inherits ArrayFunction

#Region "Variables"

    ''' <summary>
    ''' 2 ^ 6 is a Double, converted to 64; since ReDim takes an upper bound, the default array
    ''' holds 65 samples.
    ''' </summary>
    Public Const DefaultLenght As Integer = 2 ^ 6
    Protected values() As Double
    Protected intIndependentScale As MidRange.ScaleBasic
    Protected intIsPeriodic As Boolean
    Protected intIsDiscrete As Boolean

#End Region

#Region "Costructores"
    Public Sub New()
        MyBase.New()
        ReDim values(DefaultLenght)
    End Sub

    Public Sub New(ByVal Lenght As Integer)
        ReDim values(Lenght)
    End Sub
#End Region

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        intIndependentScale = New MidRange.ScaleBasic

    End Sub

#Region "Properties"
    Public Property DefinitionRange() As CYSANEX.Math.RangeF
        Get
            Return intIndependentScale.Range
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            ' The range maps onto the sample indices 0 to Length - 1.
            intIndependentScale.Reset(Value.Max, Value.Min, values.Length - 1, 0)
        End Set
    End Property

    Public Property IsPeriodic() As Boolean
        Get
            Return intIsPeriodic
        End Get
        Set(ByVal Value As Boolean)
            intIsPeriodic = Value
        End Set
    End Property

    Public Overrides ReadOnly Property IsConstant() As Boolean
        Get
            Return False
        End Get
    End Property


    Public Property IsDiscrete() As Boolean
        Get
            Return intIsDiscrete
        End Get
        Set(ByVal Value As Boolean)
            intIsDiscrete = Value
        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As Double
        Get
            Return values(Index)
        End Get
        Set(ByVal Value As Double)
            values(Index) = Value
        End Set
    End Property
    Public Property Lenght() As Integer
        Get
            If values Is Nothing Then ReDim values(DefaultLenght)
            Return values.Length
        End Get
        Set(ByVal Value As Integer)
            ' Requests of 10 or less, or equal to the current count, are ignored. Otherwise ReDim
            ' Preserve keeps the leading samples and treats Value as an upper bound, leaving Value
            ' + 1 of them, so setting 100 then reads back 101. The DefinitionRange scale is not
            ' rebuilt here.
            If Value <> Lenght AndAlso Value > 10 Then
                ReDim Preserve values(Value)
            End If
        End Set
    End Property
#End Region

#Region "Operations"
    Public Sub Clear()
        ' Reallocates at the same count, so every sample becomes zero.
        ReDim values(values.Length - 1)
    End Sub
    Public Overrides Function Calc(ByVal z As Math.ComplexUndefinied) As Math.ComplexUndefinied
        Return Calc(z.Real)
    End Function

    Public Overrides Function Calc(ByVal s As Double) As Math.ComplexUndefinied
        If intIsDiscrete Then
            ' CInt rounds to the nearest integer and sends halves to the even one, so both 2.5 and
            ' 1.5 pick sample 2.
            Dim i As Integer = CInt(intIndependentScale.Calc(s))
            If intIsPeriodic Then
                i = Periodize(i)
                Return New Math.ComplexUndefinied(values(i))
            Else
                If (i >= values.Length OrElse i < 0) Then
                    Return Nothing
                Else
                    Return New Math.ComplexUndefinied(values(i))
                End If
            End If

        Else
            Dim fIndex As Double = intIndependentScale.Calc(s)
            ' For a fractional index the two neighbours bracket it: 3.4 gives Ceiling 4 and Floor
            ' 3, and the result is the plain average of samples 3 and 4, not weighted by the
            ' fraction.
            Dim iIndex1 As Integer = CInt(System.Math.Ceiling(fIndex))
            Dim iIndex2 As Integer = CInt(System.Math.Floor(fIndex))
            ' A whole-number index inside the array lands exactly on a sample, so no interpolation
            ' is needed. One outside it is wrapped or refused below, as a fractional one is.
            If iIndex1 = iIndex2 AndAlso iIndex1 >= 0 AndAlso iIndex1 < values.Length Then
                Return New Math.ComplexUndefinied(values(iIndex1))
            Else
                If intIsPeriodic Then
                    iIndex1 = Periodize(iIndex1)
                    iIndex2 = Periodize(iIndex2)
                    Return New Math.ComplexUndefinied(InterPolation(values(iIndex1), values(iIndex2)))
                Else
                    ' Refuses when either neighbour falls outside the array. For example, -0.5
                    ' gives Floor -1, so the call returns Nothing.
                    If (iIndex1 >= values.Length OrElse iIndex2 < 0) Then
                        Return Nothing
                    Else
                        Return New Math.ComplexUndefinied(InterPolation(values(iIndex1), values(iIndex2)))
                    End If

                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Wraps an index into 0 to Length - 1. With 65 samples, 70 becomes 5, and -3 becomes ((-3 Mod
    ''' 65) + 65) Mod 65 = 62, because Mod keeps the sign of the dividend.
    ''' </summary>
    Public Function Periodize(ByVal i As Integer) As Integer
        If i >= values.Length AndAlso values.Length > 0 Then
            i = i Mod values.Length
        ElseIf i < 0 Then
            i = ((i Mod values.Length) + values.Length) Mod values.Length
        End If
        Return i
    End Function

    Public Overridable Function InterPolation(ByVal A As Math.ComplexUndefinied, ByVal B As Math.ComplexUndefinied) As Math.ComplexUndefinied
        Return 0.5 * (A + B)
    End Function

    Public Overridable Function InterPolation(ByVal A As Double, ByVal B As Double) As Double
        Return 0.5 * (A + B)
    End Function

#End Region
  
End Class
