''' <summary>
''' A Hashtable with take-and-remove and replace helpers. GetValue returns an entry's value and
''' deletes the entry, and gives Nothing for a missing key. UpdateValue replaces the value of an
''' existing key and returns True; otherwise it returns False and adds the pair only if
''' AddIfDontFind is set.
''' </summary>
Public Class BVHashTable
  Inherits System.Collections.Hashtable
  Public Function GetValue(ByVal key As Object) As Object
    GetValue = MyBase.Item(key)
    Me.Remove(key)
  End Function
  '	update
  Public Function UpdateValue(ByVal key As Object, ByVal Value As Object) As Boolean
    If MyBase.Contains(key) Then
      MyBase.Remove(key)
      MyBase.Add(key, Value)
      Return True
    Else
      Return False
    End If
  End Function
  Public Function UpdateValue(ByVal key As Object, ByVal Value As Object, ByVal AddIfDontFind As Boolean) As Boolean
    If MyBase.Contains(key) Then
      MyBase.Remove(key)
      MyBase.Add(key, Value)
      Return True
    Else
      If AddIfDontFind Then
        MyBase.Add(key, Value)
      End If
      Return False
    End If
  End Function
End Class
