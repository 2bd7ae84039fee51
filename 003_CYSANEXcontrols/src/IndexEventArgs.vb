''' <summary>
''' Event data carrying a pair of integer indices, X and Y.
''' </summary>
<CLSCompliant(True)> Public Class IndexEventArgs : Inherits EventArgs

	Public IndexX, IndexY As Integer

	Public Sub New(ByVal x As Integer, ByVal y As Integer)
		IndexX = x
		IndexY = y
	End Sub

End Class
