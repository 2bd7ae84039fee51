''' <summary>
''' Mutable pair of two values of independent types, set together by the constructor and replaceable
''' separately through Object1 and Object2.
''' </summary>
Public Class TwistedPair(Of T, T2)

    Public Sub New(ByVal obj1 As T, ByVal obj2 As T2)
        intObj1 = obj1
        intObj2 = obj2
    End Sub

    Private intObj1 As T
    Public Property Object1() As T
        Get
            Return intObj1
        End Get
        Set(ByVal value As T)
            intObj1 = value
        End Set
    End Property

    Private intObj2 As T2
    Public Property Object2() As T2
        Get
            Return intObj2
        End Get
        Set(ByVal value As T2)
            intObj2 = value
        End Set
    End Property

End Class
