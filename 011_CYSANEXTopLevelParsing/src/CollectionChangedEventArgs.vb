''' <summary>
''' Event data naming the object a collection change touched and whether it was added, removed or
''' changed; the constructor sets both, and the properties let handlers read or replace them.
''' </summary>
<CLSCompliant(True)> _
Public Class CollectionChangedEventArgs
	Inherits EventArgs
	Protected intChangedObject As Object
	Protected intOperation As OperationTypes
	Public Sub New(ByVal objectChanged As Object, ByVal Operation As OperationTypes)
		intChangedObject = objectChanged
		intOperation = Operation
	End Sub
	Public Property Operation() As OperationTypes
		Get
			Return Me.intOperation
		End Get
		Set(ByVal Value As OperationTypes)
			intOperation = Value
		End Set
	End Property
	Public Property ObjectChanged() As Object
		Get
			Return Me.intChangedObject
		End Get
		Set(ByVal value As Object)
			Me.intChangedObject = value
		End Set
	End Property

	''' <summary>
	''' Says whether ObjectChanged was added to, removed from or changed within the collection.
	''' </summary>
	Public Enum OperationTypes As Integer
		Added
		Removed
		Changed
		''' <summary>
		''' Add and Remove share the values of Added and Removed, so either name compares equal.
		''' </summary>
		Add = Added
		Remove = Removed
	End Enum
End Class
