''' <summary>
''' One root locus branch: the points for K &gt; 0 and those for K &lt; 0. A Shared or Both point
''' (the seed pole) goes to both lists.
''' </summary>
<CLSCompliant(True)> _
Public Class Branch
    Protected intKPlus As New List(Of ComplexUndefinied)
    Protected intKMinus As New List(Of ComplexUndefinied)

    Public Sub Add(ByVal Value As ComplexUndefinied, ByVal SubBranch As SingularityType)
        If SubBranch <> SingularityType.KMinus Then intKPlus.Add(Value)
        If SubBranch <> SingularityType.KPlus Then intKMinus.Add(Value)
    End Sub

    Default Public ReadOnly Property Item(ByVal Sign As ConstantSign) As List(Of ComplexUndefinied)
        Get
            If Sign = ConstantSign.Plus Then Return intKPlus
            Return intKMinus
        End Get
    End Property

    Public ReadOnly Property KPlusCount() As Integer
        Get
            Return intKPlus.Count
        End Get
    End Property

    Public ReadOnly Property KMinusCount() As Integer
        Get
            Return intKMinus.Count
        End Get
    End Property

    Public Function Values(ByVal Sign As ConstantSign) As ComplexUndefinied()
        Return Item(Sign).ToArray
    End Function
End Class
