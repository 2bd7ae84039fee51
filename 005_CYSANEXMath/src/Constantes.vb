''' <summary>
''' Two value structures hold a complex number, one in rectangular form (Real, Imaginario) and one
''' in polar form (Modulo, Angulo), each with a PointDescription. Each converts to the other by
''' passing itself to BVMathFunctions. The two-argument constructors leave PointDescription at its
''' default.
''' </summary>
Public Structure ComplexBinomical

    Public Real As Double
    Public Imaginario As Double
    Public PointDescription As PointDescriptor

#Region "Constructor"

    Public Sub New(ByVal newReal As Double, ByVal newImag As Double)
        Real = newReal
        Imaginario = newImag
    End Sub

#End Region

#Region "Conversores"

    Public Function ToPolar() As ComplexPolar
        Return BVMathFunctions.BinomicToPolar(Me)
    End Function

#End Region

End Structure

Public Structure ComplexPolar

    Public Modulo As Double
    Public Angulo As Double
    Public PointDescription As PointDescriptor

#Region "Constructor"

    Public Sub New(ByVal newModulo As Double, ByVal newAngulo As Double)
        Modulo = newModulo
        Angulo = newAngulo
    End Sub

#End Region

#Region "Conversores"

    Public Function ToBinomical() As ComplexBinomical
        Return BVMathFunctions.PolarToBinomic(Me)
    End Function

#End Region

End Structure
