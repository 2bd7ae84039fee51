' A ring of objects whose length is set at construction. Add appends until the backing ArrayList
' reaches its initial capacity, then drops the oldest item. The two Cicle methods rotate the items
' in place with adjacent swaps.
Option Explicit On 
Option Strict On
Imports System
Imports System.Collections
Public Class CiclicArray
  Protected Alist As ArrayList
  Public Sub New(ByVal Lenght As Integer)
    If Lenght < 1 Then
      Throw New Exception
    End If
    Alist = New ArrayList(Lenght)
  End Sub
  Public Overridable Function Add(ByVal Value As Object) As Integer
    If Alist.Count < Alist.Capacity Then
      Return Alist.Add(Value)
    Else
      Alist.RemoveAt(0)
      Return Alist.Add(Value)
    End If
  End Function
  Public Overridable Sub ClockCicle()
    Dim i As Integer
    ' Each swap carries the front item one slot further, so A,B,C becomes B,C,A; the pass stops at
    ' the first Nothing, so items after a gap stay where they are.
    For i = 1 To Alist.Count - 1
      If Alist.Item(i) Is Nothing Then
        Exit Sub
      Else : Swap(Alist.Item(i), Alist.Item(i - 1))
      End If
    Next
  End Sub
  Public Overridable Sub UnWiseCicle()
    Dim i As Integer
    ' Swapping from the end backwards rotates the other way, so A,B,C becomes C,A,B; a Nothing
    ' entry only skips its own swap and does not end the pass.
    For i = Alist.Count - 1 To 1 Step -1
      If Alist.Item(i) IsNot Nothing Then
        Swap(Alist.Item(i), Alist.Item(i - 1))
      End If
    Next
  End Sub
  ''' <summary>
  ''' The swap writes back into the list because VB copies ByRef property arguments back into
  ''' Alist.Item after the call.
  ''' </summary>
  Protected Sub Swap(ByRef obj1 As Object, ByRef obj2 As Object)
    Dim tmp As Object
    tmp = obj1
    obj1 = obj2
    obj2 = tmp
  End Sub
  Public Overridable Sub Clear()
    Alist.Clear()
  End Sub
  Default Public Overridable Property Item(ByVal Index As Integer) As Object
    Get
      Return Alist.Item(Index)
    End Get
    Set(ByVal Value As Object)
      Alist.Item(Index) = Value
    End Set
  End Property
End Class
