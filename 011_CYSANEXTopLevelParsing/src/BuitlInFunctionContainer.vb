' Holds a built-in function's name, description, operator string and one delegate. The constructor
' overload, picked by delegate type, sets the operator kind: OperDelegateU gives Binary,
' OperDelegateUU gives Unary and DependentFunctionContainer gives BinaryDependent. DelegatePointer
' returns whichever plain delegate is set, while the dependent delegate is exposed through its own
' property. The naming properties cannot be changed from outside: their setters only send a
' message and leave the values unchanged.
Imports CYSANEX.Math
Imports garviTor

Public Class BuitlInFunctionContainer
	Implements IDescribible
	Protected intName As DescribibleBase
	Protected intExpresionOperator As String
	Protected intDelegateUU As OperDelegateUU
	Protected intDelegateU As OperDelegateU
	Protected intDelegateDU As DependentFunctionContainer
	Protected intOperatorType As EOperatorType
	Public Enum EOperatorType As Integer
		Unary
		Binary
		BinaryDependent
		''' <summary>
		''' Operator is an alias that shares its value with Binary, so the two compare equal.
		''' </summary>
		[Operator] = Binary
	End Enum
	Public Sub New(ByVal Name As String, ByVal Desc As String, ByVal StrConv As String, ByVal Del As OperDelegateU)
		Me.Initialize(Name, Desc, StrConv)
		intDelegateU = Del
		intOperatorType = EOperatorType.Binary
	End Sub
	Public Sub New(ByVal Name As String, ByVal Desc As String, ByVal StrConv As String, ByVal Del As DependentFunctionContainer)
		Me.Initialize(Name, Desc, StrConv)
		intDelegateDU = Del
		intOperatorType = EOperatorType.BinaryDependent
	End Sub
	Public Sub New(ByVal Name As String, ByVal Desc As String, ByVal StrConv As String, ByVal Del As OperDelegateUU)
		Me.Initialize(Name, Desc, StrConv)
		intDelegateUU = Del
		intOperatorType = EOperatorType.Unary
	End Sub
	Protected Sub Initialize(ByVal Name As String, ByVal Desc As String, ByVal StrConv As String)
		' Each instance gets its own DescribibleBase; Description is never assigned here, so it
		' keeps whatever DescribibleBase starts with.
		intName = New garviTor.DescribibleBase
		intName.Name = Name
		intName.BriefDescription = Desc
		intExpresionOperator = StrConv
	End Sub

	Public ReadOnly Property FunctionExpresionOperator() As String
		Get
			Return Me.intExpresionOperator
		End Get
	End Property
	Public ReadOnly Property FunctionDescription() As String
		Get
			Return Me.intName.BriefDescription
		End Get
	End Property
	Public ReadOnly Property OperatorType() As EOperatorType
		Get
			Return Me.intOperatorType
		End Get
	End Property

	Public ReadOnly Property FunctionName() As String
		Get
			Return Me.intName.Name
		End Get
	End Property
	Public ReadOnly Property DelegatePointer() As System.Delegate
		Get
			' For a BinaryDependent container both plain delegates are Nothing, so this returns
			' Nothing.
			If Not Me.intDelegateU Is Nothing Then
				Return Me.intDelegateU
			Else
				Return Me.intDelegateUU
			End If
		End Get
	End Property
	Public ReadOnly Property DelegateDependentPointer() As DependentFunctionContainer
		Get
			Return Me.intDelegateDU
		End Get
	End Property
	Public Property Name() As String Implements IDescribible.Name
		Get
			Return Me.intName.Name
		End Get
		Set(ByVal value As String)
			' Reports the attempted value as an Inacurate message; the stored name stays as
			' constructed.
			MessageManager.Send(Me, New MessageEventArgs("Trying to change Built Function Name To:" & value, garviTor.MessageEventArgs.EMessageType.Inacurate))
		End Set
	End Property
	Public Property BriefDescription() As String Implements IDescribible.BriefDescription
		Get
			Return Me.intName.BriefDescription
		End Get
		Set(ByVal value As String)
			MessageManager.Send(Me, New MessageEventArgs("Trying to change Built Function BriefDescription To:" & value, garviTor.MessageEventArgs.EMessageType.Inacurate))
		End Set
	End Property
	Public Property Description() As String Implements IDescribible.Description
		Get
			Return Me.intName.Description
		End Get
		Set(ByVal value As String)
			MessageManager.Send(Me, New MessageEventArgs("Trying to change Built Function Description To:" & value, garviTor.MessageEventArgs.EMessageType.Inacurate))
		End Set
	End Property
End Class
