''' <summary>
''' Evaluates a complex-valued function over a bounded real parameter interval, exposing that
''' interval as Range and passing each argument, restricted to the interval, to the assigned
''' Function object.
''' </summary>
Public Class RealCurve
    Implements Math.ICurve
    Protected intRange As CYSANEX.Math.RangeF
    ''' <summary>
    ''' Must be assigned through Function before Calc runs, since Calc dereferences it
    ''' unconditionally.
    ''' </summary>
    Protected intFn As [Function]

#Region "Initializations"
    Protected Sub Initialize()
    End Sub
#End Region


#Region "Properties"
    Public Property [Function]() As [Function]
        Get
            Return intFn
        End Get
        Set(ByVal value As [Function])
            intFn = value
        End Set
    End Property
    Public ReadOnly Property Range() As Math.RangeF Implements Math.ICurve.Range
        Get
            Return intRange
        End Get
    End Property
#End Region

#Region "Operations"
    ''' <summary>
    ''' Arguments outside Range are clamped to the nearest end, so the curve stays constant beyond
    ''' Min and Max.
    ''' </summary>
    Public Function Calc(ByVal s As Double) As Math.ComplexUndefinied Implements Math.ICurve.Calc
        If intRange.Contains(s) Then
            Return intFn.Calc(s)
        Else
            ' With Range 0 to 1, s = 2.5 evaluates at 1 and s = -3 at 0.
            If s > intRange.Max Then
                Return intFn.Calc(CDbl(intRange.Max))
            Else
                Return intFn.Calc(CDbl(intRange.Min))
            End If
        End If
    End Function
#End Region
End Class
