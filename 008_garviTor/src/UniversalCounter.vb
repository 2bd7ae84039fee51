''' <summary>
''' Steps a count the same way Counter does, but the value is a Shared field, so every caller in the
''' application domain shares one count.
''' </summary>
Public Class UniversalCounter
  Protected Shared i As Long
  Public Shared ReadOnly Property Count() As Long
    Get
      Return i
    End Get
  End Property
  Public Shared Function Increment() As Long
    i += 1
    Return i
  End Function
  Public Shared Function Decrement() As Long
    i -= 1
    Return i
  End Function
  Public Shared Sub Reset()
    i = 0
  End Sub
  Public Shared Sub [Set](ByVal Value As Integer)
    i = Value
  End Sub
End Class
