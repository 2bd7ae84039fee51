''' <summary>
''' Contract for a complex-plane region: membership and boundary tests for a ComplexUndefinied
''' value.
''' </summary>
Public Interface IComplexRegion
    Function IsInTo(ByVal c As ComplexUndefinied) As Boolean
    Function IsAtLimit(ByVal c As ComplexUndefinied) As Boolean
End Interface
