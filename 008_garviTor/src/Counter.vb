''' <summary>
''' A per-instance Long tally starting at 0; Increment and Decrement step it by one and return the
''' new value.
''' </summary>
Public Class Counter
  Protected i As Long
  Public ReadOnly Property Count() As Long
    Get
      Return i
    End Get
  End Property
  Public Function Increment() As Long
    i += 1
    Return i
  End Function
  Public Function Decrement() As Long
    i -= 1
    Return i
  End Function
  Public Sub Reset()
    i = 0
  End Sub
  Public Sub [Set](ByVal Value As Integer)
    i = Value
  End Sub
End Class
