' Splits text into space-separated words, measures each word with Graphics.MeasureString, and lays
' the words out greedily in lines no wider than the bounds width minus 20. A caller sets Text and
' Bounds, then calls the instance WrappText to fill the word and size arrays, then calls Draw or
' reads WrappedTextHeight. Draw first breaks the text into phrases at line breaks with WrappPhrase
' and InStrReturnChar. It then measures each phrase through the shared WrappText and starts every
' phrase on a new line. Both the height estimate and drawing advance each line by its height plus
' 2.
Option Explicit On 
Option Strict On
Imports System.Drawing
Public Class TextArrayWrapper


	Private intText As String
    Private intTextA() As String
    Private intLenghtA() As SizeF
    Private intBounds As Rectangle
	''' <summary>
	''' intMaxWitdh is the widest word seen by the last instance WrappText; intDefaultWitdh is the
	''' width last assigned through WrappWidth, Size or Bounds, restored when no word is wider.
	''' </summary>
	Private intMaxWitdh, intDefaultWitdh As Single
	Public Property Text() As String
		Get
			Text = intText
		End Get
		Set(ByVal Value As String)
            intText = Value
			' Only empty or Nothing text clears the arrays; other new text keeps the old
			' measurements until WrappText runs again.
			If Value Is Nothing Or Value Is String.Empty Then Reset()
		End Set
    End Property

	Public Property WrappWidth() As Single
		Get
			WrappWidth = intBounds.Width
		End Get
		Set(ByVal Value As Single)
			' CInt rounds to the nearest integer, so 150.6 becomes a width of 151 while the
			' default keeps 150.6.
			intBounds.Width = CInt(Value)
			intDefaultWitdh = Value
		End Set
	End Property

	Public Property Size() As Size
		Get
			Size = intBounds.Size
		End Get
		Set(ByVal Value As Size)
			intBounds.Size = Value
			intDefaultWitdh = Value.Width
		End Set
	End Property

	Public Property Bounds() As Rectangle
		Get
			Bounds = intBounds
		End Get
		Set(ByVal Value As Rectangle)
			intBounds = Value
			intDefaultWitdh = Value.Width
		End Set
	End Property

	Public Property Y() As Integer
		Get
			Y = intBounds.Y
		End Get
		Set(ByVal Value As Integer)
			intBounds.Y = Value
		End Set
	End Property

	Public Property X() As Integer
		Get
			X = intBounds.X
		End Get
		Set(ByVal Value As Integer)
			intBounds.X = Value
		End Set
	End Property


    ''' <summary>
    ''' Returns the bottom Y of the laid-out words, starting from Bounds.Y rather than 0. Without
    ''' measurements it returns Y, but never less than 10. Trace with width 100 and words 30, 40, 50
    ''' of height 12: h=Y+12 and len=30; then 70 fits within 80; then 120 exceeds 80, so h becomes
    ''' Y+26.
    ''' </summary>
    Public ReadOnly Property WrappedTextHeight() As Single
        Get
            If intLenghtA Is Nothing Then
                If intBounds.Y < 10 Then
                    WrappedTextHeight = 10
                Else
                    WrappedTextHeight = intBounds.Y
                End If

            Else
                Dim n, i, w As Integer
                Dim len, h As Single
                ' Words are split on spaces only, so a line break sits inside a word such as "end"
                ' & vbCrLf & "next", and any such word forces a new line.
                If InStr(intText, vbCrLf, CompareMethod.Text) > 0 Then
                    h = intBounds.Y + intLenghtA(0).Height
                    len = intLenghtA(0).Width
                    For i = 1 To intTextA.GetUpperBound(0)
                        n = InStrReturnChar(intTextA(i), w)
                        If n > 0 Then
                            len = 0
                            h += intLenghtA(i).Height + 2
                        ElseIf (len + intLenghtA(i).Width > intBounds.Width - 20) Then
                            len = 0
                            h += intLenghtA(i).Height + 2
                        Else

                        End If
                        len += intLenghtA(i).Width
                    Next
                Else
                    h = intBounds.Y + intLenghtA(0).Height
                    len = intLenghtA(0).Width
                    For i = 1 To intTextA.GetUpperBound(0)
                        If (len + intLenghtA(i).Width > intBounds.Width - 20) Then
                            len = 0
                            h += intLenghtA(i).Height + 2
                        End If
                        len += intLenghtA(i).Width
                    Next
                End If
                WrappedTextHeight = h
            End If
        End Get
    End Property


    Public ReadOnly Property TextArray() As String()
		Get
			TextArray = intTextA
		End Get
	End Property

	Public ReadOnly Property LenghtArray() As SizeF()
		Get
			LenghtArray = intLenghtA
		End Get
	End Property

	''' <summary>
	''' Splits on single spaces, so consecutive spaces produce empty words that are still measured.
	''' If the widest word exceeds the bounds, the width grows to fit it. Otherwise the default
	''' width is restored. VB treats Nothing as equal to "", so Nothing text skips all of this.
	''' </summary>
	Public Sub WrappText(ByVal G As Graphics, ByVal Font As Font)
		If intText <> String.Empty Then
			Dim i As Integer
			intMaxWitdh = 0
			intTextA = Text.Split(CType(" ", Char()))
			ReDim intLenghtA(intTextA.GetUpperBound(0))
			For i = 0 To intTextA.GetUpperBound(0)
				intLenghtA(i) = G.MeasureString(intTextA(i), Font)
				If intMaxWitdh < intLenghtA(i).Width Then intMaxWitdh = intLenghtA(i).Width
			Next
			If intMaxWitdh > intBounds.Width Then
                intBounds.Width = CInt(intMaxWitdh)
			Else
                intBounds.Width = CInt(intDefaultWitdh)
			End If
		End If
	End Sub

	''' <summary>
	''' Splits intText at each break that InStrReturnChar reports. Trace "ab" &amp; vbCrLf &amp;
	''' "cd": n=3, c=1, giving "ab"; the rest is Right(t, 6-3-1)="cd", so the result is {"ab","cd"}.
	''' Leading breaks yield empty phrases, and a trailing break adds no final empty entry.
	''' </summary>
	Protected Function WrappPhrase() As String()
		Dim n As Integer
        Dim phrases() As String
        Dim t As String
        t = intText
        Dim c As Integer
        n = InStrReturnChar(t, c)
		'INICIALIZO LA COLECCION
		ReDim phrases(0)
		phrases(0) = ""
		'SI EL TEXTO NO TIENE FINES DE RENGLON LO RETORNO.
        If n = 0 Then
            phrases(0) = t
            WrappPhrase = phrases
            Exit Function
        End If
        Dim i As Integer
        While (n > 0)
            ReDim Preserve phrases(i)
            phrases(i) = Left(t, n - 1)
            ' c is how many characters follow the CR within the break (1 for CRLF, 0 for a final
            ' CR), so those characters are dropped as well.
            t = Right(t, Len(t) - n - c)
            n = InStrReturnChar(t, c)
            i += 1
		End While
        If t <> "" Then
            ReDim Preserve phrases(i)
            phrases(i) = t
        End If
		WrappPhrase = phrases
	End Function

	''' <summary>
	''' Builds a fresh wrapper holding only the word and size arrays; Text and Bounds stay unset for
	''' the caller to assign. Empty text yields Nothing arrays, which Draw treats as a blank line.
	''' </summary>
	Public Shared Function WrappText(ByVal Text As String, ByVal G As Graphics, ByVal Font As Font) As TextArrayWrapper
        If Text <> String.Empty Then
            Dim da As New TextArrayWrapper
            Dim i As Integer
            da.intTextA = Text.Split(CType(" ", Char()))
            ReDim da.intLenghtA(da.intTextA.GetUpperBound(0))
            For i = 0 To da.intTextA.GetUpperBound(0)
                da.intLenghtA(i) = G.MeasureString(da.intTextA(i), Font)
            Next
			WrappText = da
		Else
			WrappText = New TextArrayWrapper
		End If
    End Function

    ''' <summary>
    ''' Draws the given text inside this instance's bounds through a temporary wrapper, so this
    ''' instance's own text and arrays are left as they are.
    ''' </summary>
    Public Sub Draw(ByVal Text As String, ByVal G As Graphics, ByVal Font As Font, ByVal BrushFont As Brush)
        Dim ta As TextArrayWrapper
        ta = WrappText(Text, G, Font)
        ta.Text = Text
        ta.Bounds = intBounds
        ta.Draw(G, Font, BrushFont)
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the CR that starts the first line break, or 0 if there is
    ''' none. CharLenght becomes 0 when that CR is the last character and 1 for a CRLF, and it is
    ''' left untouched when 0 is returned. A lone CR in mid-text is not treated as a break, so in
    ''' "a" &amp; vbCr &amp; "b" &amp; vbCrLf the result is 3.
    ''' </summary>
    Public Shared Function InStrReturnChar(ByVal t As String, ByRef CharLenght As Integer) As Integer
        Dim n As Integer
        'EN WINDOWS VB/NET EL SALTO DE LINEA ES VBCRLF (13,10)
        n = InStr(t, vbCr, CompareMethod.Text)

        Dim ss As String
        If n > 0 Then
            'OBTIENE LOS DOS SIGUIENTES CARACTERES
            ss = Mid(t, n, 2)
            If ss = vbCr Then
                ' SI EL 13 ES EL ULTIMO CARACTER
                CharLenght = 0
                Return n
            End If
        End If

        ' When the Like test matches, the InStr below returns the same position, so either path
        ' gives the same result.
        If t Like "*" & vbCrLf & "*" Then
            n = InStr(t, vbCrLf, CompareMethod.Text)
            If n > 0 Then
                ' SI LOS DOS CARACTERES FORMAN  13,10
                CharLenght = 1
                Return n
            End If
        End If

        n = InStr(t, vbCrLf, CompareMethod.Text)
        If n > 0 Then
            ' SI LOS DOS CARACTERES FORMAN  13,10
            CharLenght = 1
        Else
            'SI ESTOY ACA NO HAY NINGUN VBCRLF.
        End If
        InStrReturnChar = n
    End Function

    ''' <summary>
    ''' Does nothing unless word arrays exist and Text is not empty. Line height is the measured
    ''' height of a space. Words are appended while the running width stays within the width minus
    ''' 20, and the joining spaces are not counted. Trace with width 100 and words 30, 40, 50: "w0
    ''' w1" is drawn at ys, then "w2" one line lower. A word wider than the margin still gets a line
    ''' of its own.
    ''' </summary>
    Public Sub Draw(ByVal G As Graphics, ByVal Font As Font, ByVal BrushFont As Brush)
        If Not intTextA Is Nothing AndAlso (intText <> "") Then
            Dim i, n As Integer
            Dim p As Single
            Dim t As String
            Dim ys As Single
            Dim ts As SizeF
            Dim ta As TextArrayWrapper
            Dim tt() As String
            tt = WrappPhrase()
            ts = G.MeasureString(" ", Font)
            p = ts.Height
            ys = intBounds.Y
            Dim j As Integer
            For j = 0 To tt.GetUpperBound(0)
                ta = TextArrayWrapper.WrappText(tt(j), G, Font)
                If ta.TextArray Is Nothing Then
                    ys += p + 2
                    Continue For
                End If
                ' Replaces the instance arrays with the current phrase's words, so after drawing
                ' they hold the last non-empty phrase, and WrappedTextHeight then reflects only
                ' that phrase.
                intTextA = ta.TextArray
                intLenghtA = ta.LenghtArray

                t = intTextA(0)
                n = CInt(intLenghtA(0).Width)
                For i = 1 To intTextA.GetUpperBound(0)
                    If n + intLenghtA(i).Width > intBounds.Width - 20 Then
                        G.DrawString(t, Font, BrushFont, intBounds.X, ys)
                        t = intTextA(i)
                        n = 0
                        ys += p + 2
                    Else
                        t = t + " " + intTextA(i)
                    End If
                    n = CInt(n + intLenghtA(i).Width)
                Next
                G.DrawString(t, Font, BrushFont, intBounds.X, ys)
                ys += p + 2
            Next
        End If
    End Sub

    ''' <summary>
    ''' After this, Draw draws nothing and WrappedTextHeight falls back to Y until WrappText
    ''' measures again.
    ''' </summary>
    Public Sub Reset()
        intLenghtA = Nothing
        intTextA = Nothing
    End Sub

End Class
