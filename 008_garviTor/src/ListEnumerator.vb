' Non-generic IEnumerator over a List(Of T) that walks the list by index from before the first
' item; Current returns the item at that index typed as Object.
Option Explicit On 
Option Strict On
<CLSCompliant(True)> Public Class ListEnumerator(Of T)
  Implements System.Collections.IEnumerator
  Private Alist As System.Collections.Generic.List(Of T)
  Private intCurrent As Integer
  Sub New(ByVal AList As System.Collections.Generic.List(Of T))
    Me.Alist = AList
    intCurrent = -1
  End Sub
  Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
    Get
      ' Before the first MoveNext, or after Reset, the index is -1 and Current returns Nothing
      ' instead of throwing.
      If intCurrent >= 0 Then
        Return CType(Alist.Item(intCurrent), Object)
      Else
        Return Nothing
      End If
    End Get
  End Property
  Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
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
