''' <summary>
''' A tree node built on BVArrayList, where Father holds the node's own value and Parent holds the
''' value of the node above. Add wraps each object in a new child node whose Father is that object
''' and whose Parent is this node's Father, then stores the child through BVArrayList.Add. The
''' indexer unwraps it again, so reading or writing Item(i) acts on the child's Father.
''' </summary>
Public Class BVTreeArray
  Inherits BVArrayList
  Protected intFather, intParent As Object
  Public Sub New()
  End Sub
  Public Sub New(ByVal Father As Object)
    intFather = Father
  End Sub
  Public Sub New(ByVal Father As Object, ByVal Parent As Object)
    intFather = Father
    intParent = Parent
  End Sub
  Public Overrides Function Add(ByVal son As Object) As Integer
    Dim tmp As New BVTreeArray(son, intFather)
    Return MyBase.Add(tmp)
  End Function
  '	Properties
  Public Property Father() As Object
    Get
      Return intFather
    End Get
    Set(ByVal Value As Object)
      intFather = Value
    End Set
  End Property
  Public Property Parent() As Object
    Get
      Return intParent
    End Get
    Set(ByVal Value As Object)
      intParent = Value
    End Set
  End Property
  Default Public Overrides Property Item(ByVal index As Integer) As Object
    Get
      Dim tmp As BVTreeArray = DirectCast(MyBase.Item(index), BVTreeArray)
      Return tmp.Father
    End Get
    Set(ByVal Value As Object)
      Dim tmp As BVTreeArray = DirectCast(MyBase.Item(index), BVTreeArray)
      tmp.Father = Value
    End Set
  End Property
  End Class
