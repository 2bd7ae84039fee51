''' <summary>
''' Holds text plus a cursor, StartPosition, that runs from 0 to the text length, and gives
''' editor-like operations. Insert at the cursor moves the cursor past the new text, Back deletes
''' the character before the cursor and steps back, Del deletes the character under it, and Add
''' appends and puts the cursor at the end. Setting StartPosition past the end clamps it to the
''' length, and a negative value throws. The shared helpers work on plain strings:
''' ShrinkLeft("abcdefgh", "..", 5) gives "..fgh", and FillString("7", "0", 3, True) gives "007".
''' </summary>
Public Class BVString
  Protected intStr As String = ""
  Protected intStartPosition As Integer
  '	Properties
  Public Property Text() As String
    Get
      Return intStr
    End Get
    Set(ByVal Value As String)
      If Value Is Nothing Then
        intStr = ""
      Else
        intStr = Value
      End If
    End Set
  End Property
  Public Property StartPosition() As Integer
    Get
      Return intStartPosition
    End Get
    Set(ByVal Value As Integer)
      If Value < 0 Then
        Throw New System.IndexOutOfRangeException("Position must be Greater than Zero")
      ElseIf Value < intStr.Length Then
        intStartPosition = Value
      Else : intStartPosition = intStr.Length
      End If
    End Set
  End Property
  '	Add
  Public Sub Add(ByVal str As String)
    intStr = intStr & str
    intStartPosition = intStr.Length
  End Sub
  '	Insert
  Public Sub Insert(ByVal str As String)
    intStr = BVString.Insert(intStr, str, intStartPosition)
    intStartPosition += str.Length
  End Sub
  Public Sub Insert(ByVal str As String, ByVal Index As Integer)
    intStr = BVString.Insert(intStr, str, Index)
  End Sub
  Public Shared Function Insert(ByVal strMain As String, ByVal str As String, ByVal Index As Integer) As String
    Dim intStrAux As String = ""
    If Index < 0 Then
      Throw New System.IndexOutOfRangeException("Index must be Greater than Zero")
    ElseIf Index < strMain.Length Then
      intStrAux = Strings.Left(strMain, Index) + str + Strings.Right(strMain, strMain.Length - Index)
    Else : intStrAux = strMain + str
    End If
    Return intStrAux
  End Function
  '	Shrink Left
  Public Shared Overloads Function ShrinkLeft(ByVal Str As String, ByVal str2 As String, ByVal MaxLenght As Integer) As String
    If Str.Length > MaxLenght Then
      If str2.Length < MaxLenght Then
        Return str2 + Str.Substring(Str.Length - MaxLenght + str2.Length)
      Else : Return str2.Substring(0, MaxLenght)
      End If
    Else : Return Str
    End If
  End Function
  '	Fill String
  Public Shared Overloads Function FillString(ByVal MainString As String, ByVal SecundaryString As String, ByVal Lenght As Integer, ByVal Left As Boolean) As String
    Dim strAux As String
    If MainString.Length >= Lenght OrElse SecundaryString = "" OrElse SecundaryString Is Nothing Then
      Return MainString
    Else
      strAux = MainString
      While True
        If Left Then
          strAux = SecundaryString & strAux
        Else : strAux += SecundaryString
        End If
        If strAux.Length > Lenght Then
          If Left Then
            Return strAux.Substring(strAux.Length - Lenght)
          Else : Return strAux.Substring(0, Lenght)
          End If
        ElseIf strAux.Length = Lenght Then
          Return strAux
        End If
      End While
    End If
  End Function
  '	Back Remove 1 character
  Public Function Back() As Boolean
    If intStartPosition - 1 < intStr.Length AndAlso intStartPosition > 0 Then
      intStr = intStr.Remove(intStartPosition - 1, 1)
      intStartPosition -= 1
      Return True
    Else : Return False
    End If
  End Function
  '	Del Remove 1 character
  Public Function Del() As Boolean
    If intStartPosition < intStr.Length Then
      intStr = intStr.Remove(intStartPosition, 1)
      Return True
    Else : Return False
    End If
  End Function
  '	Left
  Public Function Left() As Boolean
    If intStartPosition > 0 Then
      intStartPosition -= 1
      Return True
    Else : Return False
    End If
  End Function
  '	Right
  Public Function Right() As Boolean
    If intStartPosition < intStr.Length Then
      intStartPosition += 1
      Return True
    Else : Return False
    End If
  End Function
  '	GoToBegin
  Public Sub GoToBegin()
    intStartPosition = 0
  End Sub
  '	GoToEnd
  Public Sub GoToEnd()
    intStartPosition = intStr.Length
  End Sub

End Class
