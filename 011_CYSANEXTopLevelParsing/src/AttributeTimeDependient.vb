''' <summary>
''' Class-level attribute carrying a single flag that marks a class as time dependent or not.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class AttributeTimeDependient
	Inherits Attribute
	Public IsTimeDependient As Boolean
	Public Sub New(ByVal TimeDepenedient As Boolean)
		IsTimeDependient = TimeDepenedient
	End Sub
End Class
