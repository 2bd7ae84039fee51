''' <summary>
''' Maps keys to BasicDelegate or DefaultDelegate callbacks and runs them by key. Execute does
''' nothing for a missing key, and Add with a key that already exists throws, as Hashtable.Add does.
''' Execute(Key) calls a BasicDelegate with no arguments, or otherwise a DefaultDelegate with the
''' key as sender and a new EventArgs. The three-argument overload prefers a DefaultDelegate and
''' passes the caller's sender and e through. If the fallback cast or its invocation throws, the
''' method calls Debugger.Break and rethrows.
''' </summary>
Public Class DelegateHashTable
  Protected hTbl As BVHashTable
  'Pode usar todos os Objectos Possiveis 
  Public Sub New()
    hTbl = New BVHashTable
  End Sub
  Public ReadOnly Property Count() As Integer
    Get
      Return hTbl.Count
    End Get
  End Property
  Public Sub Add(ByVal key As Object, ByVal Del As BasicDelegate)
    hTbl.Add(key, Del)
  End Sub
  Public Sub Add(ByVal key As Object, ByVal Del As DefaultDelegate)
    hTbl.Add(key, Del)
  End Sub
  Public Sub Remove(ByVal key As Object)
    hTbl.Remove(key)
  End Sub
  Public Function ContainsKey(ByVal key As Object) As Boolean
    Return hTbl.ContainsKey(key)
  End Function
  Public Function ContainsDelegate(ByVal Del As Object) As Boolean
    Return hTbl.ContainsValue(Del)
  End Function

  Public ReadOnly Property Keys() As ICollection
    Get
      Return hTbl.Keys
    End Get
  End Property
  Public ReadOnly Property Values() As ICollection
    Get
      Return hTbl.Values
    End Get
  End Property
  Public Sub Execute(ByVal Key As Object)
    If hTbl.ContainsKey(Key) Then
      If TypeOf (hTbl(Key)) Is BasicDelegate Then
        DirectCast(hTbl(Key), BasicDelegate).Invoke()
      Else
        Try
          DirectCast(hTbl(Key), DefaultDelegate).Invoke(Key, New EventArgs())
        Catch ex As Exception
          System.Diagnostics.Debugger.Break()
          Throw
        End Try
      End If
    End If
  End Sub
  Public Sub Execute(ByVal Key As Object, ByVal sender As Object, ByVal e As System.EventArgs)
    If hTbl.ContainsKey(Key) Then
      If TypeOf (hTbl(Key)) Is DefaultDelegate Then
        DirectCast(hTbl(Key), DefaultDelegate).Invoke(sender, e)
      Else
        Try
          DirectCast(hTbl(Key), BasicDelegate).Invoke()
        Catch ex As Exception
          System.Diagnostics.Debugger.Break()
          Throw
        End Try
      End If
    End If
  End Sub
End Class
