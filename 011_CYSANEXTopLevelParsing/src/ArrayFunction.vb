' Abstract base that adds nothing to FunctionBase beyond a public parameterless constructor.
Imports CYSANEX.Math
Imports garviTor
Imports System.Math


Public MustInherit Class ArrayFunction
	Inherits FunctionBase
	Public Sub New()
	End Sub
End Class
