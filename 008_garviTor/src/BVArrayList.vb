''' <summary>
''' An ArrayList with positional helpers: GetValue returns an item and removes it, and each Move
''' method takes the item out with GetValue and inserts it again at a target index that is computed
''' before the removal. Add grows Capacity by 10 when the list is full; with DoFixedSize set and
''' items present, it drops the item at index 0 instead, so the list acts as a bounded queue
''' (capacity 3 holding A,B,C, then Add D, gives B,C,D). UpdateValue either replaces a slot or moves
''' an existing value to the end. Clone copies Capacity and DoFixedSize before adding the items
''' again through Add.
''' </summary>
Public Class BVArrayList
  Inherits System.Collections.ArrayList
  Public DoFixedSize As Boolean = False
  '	Return the last Item on the ArrayList
  Public ReadOnly Property Last() As Object
    Get
      If Count > 0 Then
        Return Item(Count - 1)
      ElseIf Count = 0 Then
        Return Nothing
      Else
        Return Nothing
      End If
    End Get
  End Property
  '	Return the First Item on the ArrayList
  Public ReadOnly Property First() As Object
    Get
      If Count > 0 Then
        Return Item(0)
      Else
        Return Nothing
      End If
    End Get
  End Property
  Public Function GetValue(ByVal Index As Integer) As Object
    If Index >= 0 And Index < Count Then
      GetValue = Item(Index)
      RemoveAt(Index)
    Else
      Throw New System.IndexOutOfRangeException
    End If
  End Function
  Public Function UpdateValue(ByVal Value As Object, ByVal Index As Integer) As Boolean
    If Index >= 0 And Index < Count Then
      RemoveAt(Index)
      Insert(Index, Value)
      Return True
    Else
      Return False
    End If
  End Function
  Public Function UpdateValue(ByVal Value As Object) As Boolean
    If Contains(Value) Then
      Remove(Value)
      Add(Value)
      Return True
    Else
      Return False
    End If
  End Function
  Public Function UpdateValue(ByVal Value As Object, ByVal AddIfNecesary As Boolean) As Boolean
    If Contains(Value) Then
      Remove(Value)
      Add(Value)
      Return True
    Else
      If AddIfNecesary Then
        Add(Value)
      End If
      Return False
    End If
  End Function
  Public Overrides Function Add(ByVal Value As Object) As Integer
    If Count < Capacity Then
      Return MyBase.Add(Value)
    Else
      If DoFixedSize AndAlso Count > 0 Then
        RemoveAt(0)
        Return MyBase.Add(Value)
      Else
        Capacity += 10
        Return MyBase.Add(Value)
      End If
    End If
  End Function
  '	AddFromArray
  Public Sub AddFromArray(ByVal A As Array)
    Dim i As Integer
    For i = 0 To A.GetUpperBound(0)
      Me.Add(A(i))
    Next
  End Sub
  Public Sub InsertFromArray(ByVal A As Array, ByVal Index As Integer)
    Dim i As Integer
    If Index >= 0 Then
      For i = 0 To A.GetUpperBound(0)
        Me.Insert(Index + i, A(i))
      Next
    Else
      System.Diagnostics.Debugger.Break()
    End If
  End Sub
  '	movement
  Public Sub MoveFirst(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        Insert(0, GetValue(Index))
      Else
        Throw New System.Exception("Index Item must be 0 or positive")
      End If
    Else
      Throw New System.Exception("Index Item exceded")
    End If
  End Sub
  Public Sub MoveNext(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        If Index < Count - 1 Then
          Insert(Index + 1, GetValue(Index))
        End If
      Else
        Throw New System.Exception("Index Item must be 0 or positive")
      End If
    Else
      Throw New System.Exception("Index Item exceded")
    End If
  End Sub
  Public Sub MovePrevious(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        Insert(Math.Max(Index - 1, 0), GetValue(Index))
      Else
        Throw New System.Exception("Index Item must be 0 or positive")
      End If
    Else
      Throw New System.Exception("Index Item exceded")
    End If
  End Sub
  Public Sub MoveLast(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        If Index < Count - 1 Then
          Insert(Count - 1, GetValue(Index))
        End If
      Else
        Throw New System.Exception("Index Item must be 0 or positive")
      End If
    Else
      Throw New System.Exception("Index Item exceded")
    End If
  End Sub
  '	Clone
  Public Overrides Function Clone() As Object
    Dim AL As New BVArrayList()
    AL.Capacity = Capacity
    AL.DoFixedSize = DoFixedSize
    AL.AddFromArray(Me.ToArray())
    Return AL
  End Function
End Class
