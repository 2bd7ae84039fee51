''' <summary>
''' Evaluates the derivative of the contained function at the parser variable's current value. The
''' constructor points the inherited delegate at the shared Derivade, which wraps the function's
''' Calc and hands it, with the point, to ComplexDerivade. Value pushes the variable first and
''' afterwards writes back what PopVariable returns.
''' </summary>
<AttributeTimeDependient(True)> Public Class DFCDerivade
    Inherits DependentFunctionContainer

    Public Sub New()
        intDel = New Math.OperDelegateDependentU(AddressOf DFCDerivade.Derivade)
    End Sub

    Public Overrides Function Clone() As Object
        Return New DFCDerivade()
    End Function

    Public Shared Function Derivade(ByVal z1 As Math.ComplexUndefinied, ByVal CalcObj As Math.ICalcU) As Math.ComplexUndefinied
        Dim del As New Math.OperDelegateUU(AddressOf CalcObj.Calc)
        Return Math.BVMathFunctions.ComplexDerivade(z1, del)
    End Function

    Public Overrides ReadOnly Property Value() As Math.ComplexUndefinied
        Get
            Parser.PushVariable(Parser.Variable.Name)
            Dim z1 As Math.ComplexUndefinied = Parser.Variable.Value
            Dim z2 As Math.ComplexUndefinied = CType(intDel, Math.OperDelegateDependentU)(z1, intFunc)

            Parser.Variable.Value = Parser.PopVariable
            Return z2
        End Get
    End Property
End Class
