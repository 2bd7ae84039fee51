''' <summary>
''' Carries the slider value of SlidePropertyEditor.ValueChange.
''' </summary>
<CLSCompliant(True)> Public Class ValueChangedEventArgs : Inherits EventArgs

	Public Value As Integer

	Public Sub New(ByVal Value As Integer)
		Me.Value = Value
	End Sub

End Class
