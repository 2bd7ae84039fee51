' Samples a wrapped function at each value of a scanner and stores the resulting points. Reset
' reruns this instance's scanner and saves its values in a shared array, which Storage reuses when
' UseSharedScanner is set and otherwise refreshes first. Calc passes each scan value to the
' function as the real or imaginary part, chosen by VariableIsReal. A data change reruns Storage
' before the event is passed on.
Imports MidRange
Imports CYSANEX.Math
Imports System.Math
<CLSCompliant(True)> _
Public Class AutoSystemCalc
	Inherits ParallelSystemCalc
	Implements IVariableIsReal

	''' <summary>
	''' Scan values shared by every instance, so the last Reset on any instance decides what the
	''' others sample.
	''' </summary>
	Private Shared s() As Single


	Protected intRealIsScanVariable As VariableMain
	Public Property VariableIsReal() As VariableMain Implements IVariableIsReal.VariableIsReal
		Get
			' When the wrapped function has its own setting, that setting is used and this field
			' is bypassed.
			If TypeOf intFunction Is IVariableIsReal Then
				Return DirectCast(intFunction, IVariableIsReal).VariableIsReal
			Else
				Return Me.intRealIsScanVariable
			End If
		End Get
		Set(ByVal Value As VariableMain)
			If TypeOf intFunction Is IVariableIsReal Then
				DirectCast(intFunction, IVariableIsReal).VariableIsReal = Value
			Else
				Me.intRealIsScanVariable = Value
			End If
		End Set
	End Property

	Protected WithEvents intBr As AdvancedSingleScanner
	Protected intUseShare As Boolean
	Public Sub New(ByVal [Function] As ICalcU)
		MyBase.New([Function])
		intBr = New AdvancedSingleScanner(10, -10, 200)
		intRealIsScanVariable = VariableMain.UnKnown
	End Sub
	Public Property Scanner() As LinearSingleScanner
		Get
			Return intBr
		End Get
		Set(ByVal value As LinearSingleScanner)
			If Not value Is Nothing Then
				' Nothing is ignored, and a scanner that is not an AdvancedSingleScanner fails the
				' cast with InvalidCastException.
				intBr = CType(value, AdvancedSingleScanner)
			End If
		End Set
	End Property
	Public Property UseSharedScanner() As Boolean
		Get
			Return intUseShare
		End Get
		Set(ByVal Value As Boolean)
			intUseShare = Value
		End Set
	End Property
	Public Sub Reset()
		CType(Me.intBr, LinearSingleScanner).Reset()
		CType(Me.intBr, LinearSingleScanner).Run()
		s = CType(Me.intBr, LinearSingleScanner).OldValues
	End Sub
	''' <summary>
	''' Calculates the function at every scan value and stores the points; In raises DataChanged.
	''' Without the shared values this calculator's own scan is run first.
	''' </summary>
	Public Sub Storage()
		If Not intUseShare OrElse s Is Nothing Then Reset()
		Dim pts(s.GetUpperBound(0)) As PointC
		For i As Integer = 0 To s.GetUpperBound(0)
			pts(i) = New PointC(Calc(s(i)), s(i))
		Next
		Me.In(pts)
	End Sub
	Public Overrides Function Calc(ByVal s As Double) As CYSANEX.Math.ComplexUndefinied
		' A Real setting puts s in the imaginary part; any other setting, including the default
		' UnKnown, puts s in the real part.
		If Me.VariableIsReal <> VariableMain.Real Then
			Return Me.intFunction.Calc(New ComplexUndefinied(s, 0))
		Else
			Return Me.intFunction.Calc(New ComplexUndefinied(0, s))
		End If
	End Function
	Protected Overrides Sub OnDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Storage()
		MyBase.OnDataChanged(Me, New EventArgs)
	End Sub
End Class
