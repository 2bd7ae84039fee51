Imports CYSANEX.Math
Imports garviTor
Imports MathUtilities
Imports Xunit

Public Class MathUtilitiesTests
    ' The toolbar's five methods through their Graphics overloads (no animation), and Newton-Raphson.
    Private Shared ReadOnly Methods As Func(Of FindRootUtil, OperSingleDelegate, OperBinDelegate, Single)() = {
        Function(u, c, d) u.FRFalsePosition(Nothing, c), Function(u, c, d) u.FRSecant(Nothing, c),
        Function(u, c, d) u.FRbisection(Nothing, c), Function(u, c, d) u.FRRidders(Nothing, c),
        Function(u, c, d) u.FRNewtonRaphsonSafe(Nothing, c, d), Function(u, c, d) u.FRNewtonRaphson(c, d)}

    Friend Shared Function Messages(ByVal action As Action) As List(Of MessageEventArgs)
        Dim got As New List(Of MessageEventArgs)
        Dim handler As MessageManager.SendMessageEventHandler = Sub(s, e) got.Add(e)
        AddHandler MessageManager.SendMessage, handler
        Try
            action()
        Finally
            RemoveHandler MessageManager.SendMessage, handler
        End Try
        Return got
    End Function

    ' Each method finds 1.5 for 2x-3 on -10..10 and raises RootFound.
    <Fact>
    Public Sub EachMethodFindsLinearRootAndRaisesRootFound()
        For i As Integer = 0 To Methods.Length - 1
            Dim fr As New FindRootUtil()
            Dim raised As Boolean = False
            AddHandler fr.RootFound, Sub(s, e) raised = True
            Dim x As Single = Methods(i)(fr, Function(v) 2 * v - 3, Function(v, a) 2)
            Assert.True(System.Math.Abs(x - 1.5) <= 0.005, "method " & i & " gave " & x)
            Assert.True(fr.RootFounded AndAlso raised, "method " & i)
        Next
    End Sub

    ' No real root: every method returns 0 with RootFounded False.
    <Fact>
    Public Sub EachMethodFailsWithoutRoot()
        For i As Integer = 0 To Methods.Length - 1
            Dim fr As New FindRootUtil()
            Dim x As Single = Methods(i)(fr, Function(v) v * v + 1, Function(v, a) 2 * v)
            Assert.True(x = 0 AndAlso Not fr.RootFounded, "method " & i & " gave " & x)
        Next
    End Sub

    ' BrackedIn, x^2-3 on -10..10 in 50 steps.
    <Fact>
    Public Sub BrackedInFindsBothSignChanges()
        Dim fr As New FindRootUtil()
        fr.BrackedIn(New RangeF() {fr.Range}, Function(v) v * v - 3)
        Assert.Equal(2, fr.KnownRangesCount)
        Assert.Equal(-2.0F, fr.KnownRanges(0).Min, 3)
        Assert.Equal(-1.6F, fr.KnownRanges(0).Max, 3)
        Assert.Equal(1.6F, fr.KnownRanges(1).Min, 3)
        Assert.Equal(2.0F, fr.KnownRanges(1).Max, 3)
    End Sub

    ' BrackedOut widens the range until it holds the root of x-30, raising RangeChange.
    <Fact>
    Public Sub BrackedOutWidensRangeToHoldRoot()
        Dim fr As New FindRootUtil()
        Dim changed As Boolean = False
        AddHandler fr.RangeChange, Sub(s, e) changed = True
        Assert.True(fr.BrackedOut(fr.Range, Function(v) v - 30))
        Assert.True(changed AndAlso fr.Range.Min <= 30 AndAlso fr.Range.Max >= 30)
    End Sub

    ' BrackedOut refuses X1 = X2 with an error and gives up on a function with no root.
    <Fact>
    Public Sub BrackedOutRefusesEqualEndsAndGivesUpWithoutRoot()
        Dim fr As New FindRootUtil()
        Dim ok As Boolean = True
        Dim got = Messages(Sub() ok = fr.BrackedOut(2, 2, Function(v) v))
        Assert.False(ok)
        Assert.Equal(MessageEventArgs.EMessageType.Error, got.Single().MessageType)
        Assert.False(fr.BrackedOut(fr.Range, Function(v) v * v + 1))
        Assert.Equal(-10.0F, fr.Range.Min)
    End Sub

    ' Safe Newton-Raphson finds 2+0j for z^2-4 on x 0..5, y 0 (a root off the midpoint, with
    ' a negative value at one end), and raises RootFound.
    <Fact>
    Public Sub ComplexNewtonRaphsonSafeFindsRoot()
        Dim fc As New FindComplexRootUtil()
        Dim raised As Boolean = False
        AddHandler fc.RootFound, Sub(s, e) raised = True
        Dim calc As OperDelegateUU = Function(z) z * z - 4
        Dim r = fc.FRNewtonRaphsonSafe(New Areaf(New RangeF(0, 5), New RangeF(0, 0)), calc,
                                       Function(z, c, a) BVMathFunctions.ComplexDerivade(z, c))
        Assert.True(raised)
        Assert.Equal(2.0, r.Real, 3)
        Assert.Equal(0.0, r.Imaginary, 3)
    End Sub

    ' BrackedOut moves the end with the smaller modulus out by 1.6 spans until the values
    ' change sign: 1 -> 2.6 -> 6.76 for z-5.
    <Fact>
    Public Sub ComplexBrackedOutWidensIntoKnownAreas()
        Dim fc As New FindComplexRootUtil()
        Dim calc As OperDelegateUU = Function(z) z - 5
        Assert.True(fc.BrackedOut(New ComplexUndefinied(0, 0), New ComplexUndefinied(1, 0), calc))
        Dim a As Areaf = fc.KnownAreas.Single()
        Assert.Equal(0.0F, a.XMin)
        Assert.Equal(6.76F, a.XMax, 3)
    End Sub

    ' Complex error paths: same-side ends are refused with a warning, equal ends with an error.
    <Fact>
    Public Sub ComplexRefusesUnbracketedAndEqualEnds()
        Dim fc As New FindComplexRootUtil()
        Dim calc As OperDelegateUU = Function(z) 5 - z
        Dim got = Messages(Sub() fc.FRNewtonRaphsonSafe(New Areaf(New RangeF(-1, 1), New RangeF(-1, -1)), calc,
                                                         Function(z, c, a) BVMathFunctions.ComplexDerivade(z, c)))
        Assert.Equal(MessageEventArgs.EMessageType.Warning, got.Single().MessageType)
        Dim ok As Boolean = True
        got = Messages(Sub() ok = fc.BrackedOut(New ComplexUndefinied(1, 0), New ComplexUndefinied(1, 0), calc))
        Assert.False(ok)
        Assert.Equal(MessageEventArgs.EMessageType.Error, got.Single().MessageType)
        Assert.Empty(fc.KnownAreas)
    End Sub
End Class
