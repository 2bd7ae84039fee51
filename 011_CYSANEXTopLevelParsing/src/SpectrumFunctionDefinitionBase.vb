' Declares an abstract operation evaluated at either a complex or a real point, each returning a
' ComplexUndefinied, along with a concrete subclass that overrides both overloads.
Imports CYSANEX.Math

Public Class SpectrumFunctionDefinition
    Inherits SpectrumFunctionDefinitionBase

    Public Overrides Function Operation(ByVal point As ComplexUndefinied) As ComplexUndefinied

    End Function

    Public Overrides Function Operation(ByVal point As Double) As ComplexUndefinied

    End Function


End Class

Public MustInherit Class SpectrumFunctionDefinitionBase
    Public MustOverride Function Operation(ByVal point As ComplexUndefinied) As ComplexUndefinied
    Public MustOverride Function Operation(ByVal point As Double) As ComplexUndefinied

End Class
