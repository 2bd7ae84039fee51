''' <summary>
''' A generic List with First and Last accessors, plus methods that move one item to the front, one
''' step forward, one step back or to the end by removing it and inserting it again. First and Last
''' return the type's default value when the list is empty, for example 0 for a list of Integer. An
''' index outside the list throws IndexOutOfRangeException only while LaunchException is True, which
''' is the default; when it is False, the call does nothing. MovePrevious also rejects index 0, and
''' MoveNext and MoveLast leave the final item where it is.
''' </summary>
Public Class BVList(Of T)
  Inherits System.Collections.Generic.List(Of T)
  Protected intLaunchException As Boolean = True
  Public Property LaunchException() As Boolean
    Get
      Return intLaunchException
    End Get
    Set(ByVal Value As Boolean)
      intLaunchException = Value
    End Set
  End Property
  Public ReadOnly Property Last() As T
    Get
      If Count > 0 Then
        Return Item(Count - 1)
      ElseIf Count = 0 Then
        Return Nothing
      Else : Return Nothing
      End If
    End Get
  End Property
  Public ReadOnly Property First() As T
    Get
      If Count > 0 Then
        Return Item(0)
      Else : Return Nothing
      End If
    End Get
  End Property
  '	Movement
  Public Sub MoveFirst(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        Dim i As T = Item(Index)
        RemoveAt(Index)
        Insert(0, i)
      Else
        If intLaunchException Then
          Throw New System.IndexOutOfRangeException("Index Item must be 0 or positive")
        End If
      End If
    Else
      If intLaunchException Then
        Throw New System.IndexOutOfRangeException("Index Item exceded")
      End If
    End If
  End Sub
  Public Sub MoveNext(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        If Index < Count - 1 Then
          Dim i As T = Item(Index)
          RemoveAt(Index)
          Insert(Index + 1, i)
        End If
      Else
        If intLaunchException Then
          Throw New System.IndexOutOfRangeException("Index Item must be 0 or positive")
        End If
      End If
    Else
      If intLaunchException Then
        Throw New System.IndexOutOfRangeException("Index Item exceded")
      End If
    End If
  End Sub
  Public Sub MovePrevious(ByVal Index As Integer)
    If Index < Count Then
      If Index > 0 Then
        Dim i As T = Item(Index)
        RemoveAt(Index)
        Insert(Index - 1, i)
      Else
        If intLaunchException Then
          Throw New System.IndexOutOfRangeException("Index Item must be 0 or positive")
        End If
      End If
    Else
      If intLaunchException Then
        Throw New System.IndexOutOfRangeException("Index Item exceded")
      End If
    End If
  End Sub
  Public Sub MoveLast(ByVal Index As Integer)
    If Index < Count Then
      If Index >= 0 Then
        If Index < Count - 1 Then
          Dim i As T = Item(Index)
          RemoveAt(Index)
          ' Count has already dropped by one after RemoveAt, so inserting at Count appends the item.
          Insert(Count, i)
        End If
      Else
        If intLaunchException Then
          Throw New System.IndexOutOfRangeException("Index Item must be 0 or positive")
        End If
      End If
    Else
      If intLaunchException Then
        Throw New System.IndexOutOfRangeException("Index Item exceded")
      End If
    End If
  End Sub
End Class
