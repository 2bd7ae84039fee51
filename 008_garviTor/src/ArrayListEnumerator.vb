' Walks an ArrayList by index for non-generic enumeration, starting before the first item;
' MoveNext advances the index and Current reads the list at that index.
Option Explicit On 
Option Strict On
<CLSCompliant(True)> Public Class ArrayListEnumerator
  Implements System.Collections.IEnumerator
  Private Alist As ArrayList
  Private intCurrent As Integer
  Sub New(ByVal AList As System.Collections.ArrayList)
    Me.Alist = AList
    intCurrent = -1
  End Sub
  Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
    Get
      If intCurrent >= 0 Then
        Return Alist(intCurrent)
      Else
        Return Nothing
      End If
    End Get
  End Property
  Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
    ' Count is read again on every call, so the walk follows the list as it is now; an empty list
    ' returns False at once.
    If intCurrent < Alist.Count - 1 Then
      intCurrent += 1
      Return True
    Else : Return False
    End If
  End Function

  Public Sub Reset() Implements System.Collections.IEnumerator.Reset
    intCurrent = -1
  End Sub

End Class
