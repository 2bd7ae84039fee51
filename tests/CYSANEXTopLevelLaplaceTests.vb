Imports CYSANEX.Math
Imports CYSANEX.TopLevel.Laplace
Imports CYSANEX.TopLevel.Parsing
Imports Xunit

' Shares the parser's state with the parsing tests.
<Collection("FunctionManager")>
Public Class CYSANEXTopLevelLaplaceTests

    Private Shared Function Lap(ByVal Name As String, ByVal K As Double, ByVal ParamArray Poles() As Double) As LaplaceFunction
        Dim fn As New LaplaceFunction(Name)
        fn.Real = K
        For Each p As Double In Poles
            fn.Add(New Singularity(New ComplexUndefinied(p, 0)))
        Next
        Return fn
    End Function

    Private Shared Sub Near(ByVal Expected As ComplexUndefinied, ByVal Actual As ComplexUndefinied)
        Assert.True((Expected - Actual).Module <= 0.000001 * Expected.Module, Expected.ToString & " <> " & Actual.ToString)
    End Sub

    ' The Bode calculation of the Laplace amplifier equals that of its parseable twin.
    <Fact>
    Public Sub LaplaceAmplifierInBodeModeEqualsParseableTwin()
        Dim A As New AutoSystemCalc(Lap("A", 100000, -1000, -100000))
        Dim Twin As New AutoSystemCalc(FunctionManager.Add("100000/((1+z/1000)*(1+z/100000))", ""))
        A.VariableIsReal = VariableMain.Real
        Twin.VariableIsReal = VariableMain.Real
        For Each w As Double In New Double() {0, 1000, 10000, 1000000}
            Near(Twin.Calc(w), A.Calc(w))
        Next
        Assert.Equal(100000.0 / System.Math.Sqrt(2 * 1.0001), A.Calc(1000).Module, 0)
    End Sub

    ' Adding, moving and removing a singularity change F and raise DataChange;
    ' Singularities is a copy, so the list can be cleared while looping over it.
    <Fact>
    Public Sub SingularityChangesRaiseDataChangeAndChangeValue()
        Dim fn As LaplaceFunction = Lap("A", 100)
        Dim changes As Integer
        AddHandler fn.DataChange, Sub(s, e) changes += 1
        Dim s10 As New ComplexUndefinied(0, 10)
        Dim p As New Singularity(New ComplexUndefinied(-10, 0))
        fn.Add(p)
        Assert.Equal(1, changes)
        Near(100 / (1 + New ComplexUndefinied(0, 1)), fn.Calc(s10))
        p.Real = -100
        Assert.Equal(2, changes)
        Near(100 / (1 + New ComplexUndefinied(0, 0.1)), fn.Calc(s10))
        fn.Remove(p)
        fn.Remove(p)
        p.Real = -10
        Assert.Equal(3, changes)
        Near(New ComplexUndefinied(100, 0), fn.Calc(s10))
        fn.Add(New Singularity(New ComplexUndefinied(-5, 0)))
        fn.Add(New Singularity(New ComplexUndefinied(-7, 0), 1, False))
        For Each sng As Singularity In fn.Singularities
            fn.Remove(sng)
        Next
        Assert.Equal(0, fn.SingCount)
        Assert.True(fn.IsConstant)
    End Sub

    ' A conjugated pair gives F both factors and counts twice; removing either takes both.
    <Fact>
    Public Sub ConjugatedPairIsHeldWhole()
        Dim fn As LaplaceFunction = Lap("A", 1)
        Dim p As New Singularity(New ComplexUndefinied(-10, 20))
        Dim c As New Singularity
        c.Conjugate = p
        fn.Add(p)
        Dim s As New ComplexUndefinied(0, 1000)
        Dim pv As New ComplexUndefinied(-10, 20), cv As New ComplexUndefinied(-10, -20)
        Near(1 / ((1 - s / pv) * (1 - s / cv)), fn.Calc(s))
        Assert.Equal(2, fn.PoleCount)
        Assert.True(fn.Contains(c))
        fn.Remove(c)
        Assert.Equal(0, fn.SingCount)
    End Sub

    ' The integrator/derivator demos: a singularity at the origin is a plain s factor; Order is
    ' a power; anything not a pole is a zero.
    <Fact>
    Public Sub OriginIsPlainSOrderIsPowerZeroIsNumerator()
        Dim fn As LaplaceFunction = Lap("A", 2)
        fn.Add(New Singularity(New ComplexUndefinied(0, 0), 1, False))
        fn.Add(New Singularity(New ComplexUndefinied(-1, 0), 2, True))
        Dim s As New ComplexUndefinied(0, 1)
        Near(2 * s / ((1 + s) * (1 + s)), fn.Calc(s))
        Assert.Equal(1, fn.PoleCount)
        Assert.Equal(1, fn.ZeroCount)
    End Sub

    ' Poles -100, -4000 with unit feedback: two branches from the poles meet at -2050 and
    ' leave vertically for K > 0; a recalculation does not pile branches; Af is A/(1+A*B).
    <Fact>
    Public Sub RootLocusOfTwoPoles()
        Dim A As LaplaceFunction = Lap("A", 100000, -100, -4000)
        Dim B As LaplaceFunction = Lap("B", 1)
        FunctionManager.Add(A)
        FunctionManager.Add(B)
        Dim RL As New RootLocus2(A, B, New Areaf(New RangeF(-5000, 1000), New RangeF(-3000, 3000)))
        Dim brs() As Branch = CType(RL.Data, Branch())
        Assert.Equal(2, brs.Length)
        Assert.Equal(New ComplexUndefinied(-100, 0), brs(0)(ConstantSign.Plus)(0))
        Assert.Equal(New ComplexUndefinied(-4000, 0), brs(1)(ConstantSign.Plus)(0))
        Dim n As Integer
        For Each br As Branch In brs
            For Each c As ComplexUndefinied In br.Values(ConstantSign.Plus)
                If c.Imaginary = 0 Then
                    Assert.InRange(c.Real, -4000, -100)
                Else
                    Assert.InRange(c.Real, -2060, -2040)
                    n += 1
                End If
            Next
            For Each c As ComplexUndefinied In br.Values(ConstantSign.Minus)
                Assert.Equal(0, c.Imaginary, 3)
            Next
        Next
        Assert.True(n > 10)
        Dim Kp As ComplexUndefinied() = brs(0).Values(ConstantSign.Plus).Concat(brs(1).Values(ConstantSign.Plus)).ToArray()
        For i As Integer = 0 To Kp.Length - 1
            For j As Integer = i + 1 To Kp.Length - 1
                Assert.True((Kp(i) - Kp(j)).Module >= 1, Kp(i).ToString)
            Next
        Next
        Dim s As New ComplexUndefinied(-50, 300)
        Near(RL.Calc(s), RL.LaplaceGlobalFeedBackedObject.Calc(s))
        A.Real = 1000
        Dim again() As Branch = CType(RL.Data, Branch())
        Assert.Equal(2, again.Length)
        Assert.Equal(brs(0).KPlusCount, again(0).KPlusCount)
    End Sub
End Class
