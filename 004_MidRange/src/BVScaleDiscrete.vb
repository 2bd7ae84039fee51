''' <summary>
''' Samples a scale's range at a fixed number of evenly spaced points, the first index on the
''' minimum and the last on the maximum; GetIndependentVarScaled then pushes a sample through the
''' inherited Scale and OriginOrdinate to get its screen position.
''' </summary>
Public Class BVScaleDiscrete
    Inherits BVScale


#Region "Module VARIABLES"
    Protected intNumberOfPoints As Integer = 100
#End Region

#Region "Module INIT/TERM"
    ''' <summary>
    ''' Creates a Discrete Scale
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Module PROPERTIES"
    Public Property NumberOfPoints() As Integer
        Get
            Return intNumberOfPoints
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative counts throw; a count of 1 is accepted and makes every index map to
            ' intMin, since the spacing is then 0.
            If Value > 0 Then
                If intNumberOfPoints <> Value Then
                    intNumberOfPoints = Value
                End If
            Else
                Debugger.Break()
                Throw New Exception("number of points must be greater than Zero")
            End If
        End Set
    End Property

    Default Public ReadOnly Property GetIndependentVar(ByVal Index As Integer) As Single
        Get
            Return Index * GetDiscreteDY + intMin
        End Get
    End Property

    Public Overridable ReadOnly Property GetIndependentVarScaled(ByVal Index As Integer) As Single
        Get
            Return GetIndependentVar(Index) * Scale + OriginOrdinate
        End Get
    End Property


    Public ReadOnly Property GetDiscreteDY() As Single
        Get
            If intNumberOfPoints < 2 Then Return 0
            ' N points leave N-1 gaps: range 0..10 with 11 points gives 1, so index 3 maps to 3 +
            ' intMin.
            Return (Max - Min) / (intNumberOfPoints - 1)
        End Get
    End Property
#End Region

    Public Overrides Function Clone() As Object
        Dim N As New BVScaleDiscrete
        N.Reset(Max, Min, ScreenMax, ScreenMin)
        N.NumberOfPoints = intNumberOfPoints
        Return N
    End Function

End Class
