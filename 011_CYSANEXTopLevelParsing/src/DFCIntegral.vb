''' <summary>
''' Builds a running integral of the contained function as the parser variable moves between reads
''' of Value. After Reset clears the step counter and total, the first read records the starting
''' point and reads Value again, adding a zero-width step. Each later read adds
''' ComplexDifferencialArea from the recorded point to the current one, saving and restoring the
''' variable around it, then records the current point.
''' </summary>
<AttributeTimeDependient(True)> Public Class DFCIntegral
    Inherits DependentFunctionContainer
    Protected PreviousValue As Math.ComplexUndefinied
    Protected intPreviousZ As Math.ComplexUndefinied
    Protected intC As Long

    Public Overrides Function Clone() As Object
        Return New DFCIntegral
    End Function

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property Value() As Math.ComplexUndefinied
        Get
            If intC = 0 Then
                intPreviousZ = Parser.Variable.Value
                intC += 1
                Value = Value
            Else
                Dim z2 As Math.ComplexUndefinied = Parser.Variable.Value
                Parser.PushVariable(Parser.Variable.Name)
                Dim areas As Math.ComplexUndefinied = Math.BVMathFunctions.ComplexDifferencialArea(intPreviousZ, z2, intFunc)
                intPreviousZ = z2
                PreviousValue.Real += areas.Real
                PreviousValue.Imaginary += areas.Imaginary
                Parser.Variable.Value = Parser.PopVariable
                intC += 1
                Value = PreviousValue
            End If

        End Get
    End Property

    Public Overrides Sub Reset()
        intC = 0
        PreviousValue = New Math.ComplexUndefinied
    End Sub

End Class
