''' <summary>
''' Converts between numbers and text that carry single-letter metric prefixes, and adds small
''' string and angle-formatting helpers. DecodeMultiplos parses text such as "4.7k" into a Single.
''' Multiplos goes the other way, choosing a prefix band from the value that BVMathFunctions.Order
''' reports. Every method is Shared. DecodeMultiplos and Multiplos both clear the one shared error
''' flag, so a caller must read Error right after the call it cares about, before another call
''' resets it.
''' </summary>
Public NotInheritable Class BVStrMath
    ''' <summary>
    ''' Shared by all callers and instances. A failed parse leaves it True until the next
    ''' DecodeMultiplos or Multiplos call, or a new instance, clears it.
    ''' </summary>
    Private Shared BlnError As Boolean
    Public Sub New()
        BlnError = False
    End Sub
    Public Shared ReadOnly Property [Error]() As Boolean
        Get
            [Error] = BlnError
        End Get
    End Property
    ''' <summary>
    ''' A failure returns -1 with Error set, but the text "-1" also parses to -1 with Error clear.
    ''' Only the flag, not the value, tells the two apart.
    ''' </summary>
    Public Shared Function DecodeMultiplos(ByVal Valor As String) As Single
        Dim IPos As Integer
        Dim Str1, Str2, TStr As String
        Try
            BlnError = False
            If IsNumeric(Valor) Then
                DecodeMultiplos = CSng(Valor)
                Exit Function
            End If
            ' Val reads text without a digit as 0, which is no number: fail as below.
            If Not Valor Like "*#*" Then Throw New FormatException(Valor)
            ' Val stops at the first character it cannot read. Its result is stored as text so
            ' that its length can be compared with the input: for "4.7k", TStr is "4.7", three
            ' characters against four.
            TStr = Val(Valor.Trim)
            If Len(TStr) = Len(Valor.Trim) Then
                DecodeMultiplos = CSng(TStr)
                Exit Function
            End If
            ' With a leading minus and no comma, TStr becomes the input without its sign. For
            ' example, "-4.7k" gives "4.7k", four characters against five, so the next test still
            ' isolates the suffix and the result is -4.7 * 1000.
            If Valor Like "-*" And Not Valor Like "*,*" Then
                TStr = Right(Valor, Len(Valor) - 1)
            End If
            ' One extra character means a one-letter suffix. Three extra characters, when there is
            ' no comma, take a three-letter tail. Anything else keeps the whole input, which
            ' matches no suffix and so reaches the comma and period tests.
            If Len(TStr) + 1 = Len(Valor.Trim) Then
                TStr = Right(Valor, 1)
            ElseIf Len(TStr) + 3 = Len(Valor) And Not Valor Like "*,*" Then
                TStr = Right(Valor, 3)
            Else
                TStr = Valor
            End If

            ' Suffixes are compared case-sensitively: "m" alone is milli and "M" alone is mega,
            ' while the other prefixes accept both cases. The multiplier applies to Val of the
            ' whole input, so "4.7k" gives 4.7 * 1000 = 4700.
            If TStr = "m" Then
                DecodeMultiplos = Val(Valor) * 0.001!
                Exit Function
            ElseIf TStr = "u" Or TStr = "U" Then
                DecodeMultiplos = Val(Valor) * 1.0E-6!
                Exit Function
            ElseIf TStr = "n" Or TStr = "N" Then
                DecodeMultiplos = Val(Valor) * 1.0E-9!
                Exit Function
            ElseIf TStr = "p" Or TStr = "P" Then
                DecodeMultiplos = Val(Valor) * 1.0E-12!
                Exit Function
            ElseIf TStr = "f" Or TStr = "F" Then
                DecodeMultiplos = Val(Valor) * 1.0E-15!
                Exit Function
            ElseIf TStr = "a" Or TStr = "A" Then
                DecodeMultiplos = Val(Valor) * 1.0E-18!
                Exit Function
            ElseIf TStr = "K" Or TStr = "k" Then
                DecodeMultiplos = Val(Valor) * 1000
                Exit Function
            ElseIf TStr = "M" Then
                DecodeMultiplos = Val(Valor) * 1000000
                Exit Function
            ElseIf TStr = "G" Or TStr = "g" Then
                DecodeMultiplos = Val(Valor) * 1000000000
                Exit Function
            ElseIf TStr = "T" Then
                DecodeMultiplos = Val(Valor) * 1.0E+12!
                Exit Function
            ElseIf Valor Like "*,*" Then
                IPos = InStr(1, Valor, ",", CompareMethod.Text)
                Str1 = Left(Valor, IPos - 1)
                Str2 = Right(Valor, Len(Valor) - IPos)
                TStr = DecodeMultiplos(Str1 & "." & Str2)
                DecodeMultiplos = CSng(TStr)
            ElseIf Valor Like "*.*" Then
                DecodeMultiplos = CSng(Valor)
            Else
                DecodeMultiplos = -1
                BlnError = True
            End If
        Catch
            DecodeMultiplos = -1
            BlnError = True
        End Try
    End Function
    Public Enum TypeOfDecimales
        TDecimales
        TCifrasSignificativas
    End Enum
    ''' <summary>
    ''' Formats the magnitude with a metric suffix, keeps CifrasSign decimal places by truncation
    ''' rather than rounding, then puts back the sign of Valor.
    ''' </summary>
    Public Shared Function Multiplos(ByVal Valor As Double, ByVal CifrasSign As Integer, Optional ByVal TypeOfCifres As TypeOfDecimales = TypeOfDecimales.TDecimales) As String
        Dim Cifras, CifrasDecTemp As Single
        Dim Str1 As String
        Dim Str2 As String
        Dim Value As Single
        Dim Order As Single
        BlnError = False
        ' The magnitude is narrowed to Single, so any digits beyond Single precision are lost
        ' before formatting.
        Value = System.Math.Abs(Valor)
        Order = BVMathFunctions.Order(Value)
        ' With TCifrasSignificativas, the value first goes through BVMathFunctions.RoundNumber,
        ' and the truncation below still applies afterwards.
        If TypeOfCifres = TypeOfDecimales.TCifrasSignificativas Then
            Value = BVMathFunctions.RoundNumber(Value, CifrasSign)
        End If
        ' Cifras is the truncation scale: two places give 100. A zero or negative CifrasSign gives
        ' 1, so the suffixed bands keep only whole units.
        If CifrasSign > 0 Then
            Cifras = 10 ^ CifrasSign
            CifrasDecTemp = Cifras / 10
        Else
            CifrasDecTemp = 1000
            Cifras = 1
        End If

        ' Each band scales the value into its prefix unit, multiplies by Cifras, drops the
        ' fraction with Int and divides back. The last case prints the value unscaled.
        If Value < 1 Then
            If Order < -18 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 10 ^ (-Order)) / Cifras
                Str2 = Str1 & "E" & CStr(Order)
            ElseIf Order < -15 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000000000000000000.0!) / Cifras
                Str2 = Str1 & "a"
            ElseIf Order < -12 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000000000000000.0!) / Cifras
                Str2 = Str1 & "f"
            ElseIf Order < -9 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000000000000.0!) / Cifras
                Str2 = Str1 & "p"
            ElseIf Order < -6 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000000000.0!) / Cifras
                Str2 = Str1 & "n"
            ElseIf Order < -3 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000000.0!) / Cifras
                Str2 = Str1 & "u"
            ElseIf Order < 0 Then
                Str1 = Int(System.Math.Abs(Value) * Cifras * 1000.0!) / Cifras
                Str2 = Str1 & "m"
            Else
                Str2 = CStr(Value)
            End If
        Else
            If Order < 3 Then
                If CifrasSign > 0 Then
                    Str1 = Int(Value * Cifras) / Cifras
                Else
                    Str1 = Value * 10 / 10
                End If
                Str2 = Str1
            ElseIf Order < 6 Then
                ' Example with CifrasSign 2 and an Order of 3: 4789 gives Int(4789 * 100 / 1000) /
                ' 100 = 4.78, shown as "4.78K".
                Str1 = Int(Value * Cifras / 1000.0!) / Cifras
                Str2 = Str1 & "K"
            ElseIf Order < 9 Then
                Str1 = Int(Value * Cifras / 1000000.0!) / Cifras
                Str2 = Str1 & "M"
            ElseIf Order < 12 Then
                Str1 = Int(Value * Cifras / 1000000000.0!) / Cifras
                Str2 = Str1 & "G"
            ElseIf Order < 15 Then
                Str1 = Int(Value * Cifras / 1000000000000.0!) / Cifras
                Str2 = Str1 & "T"
            Else
                ' Above the tera band the value is scaled by 10 to the minus Order and by Cifras,
                ' with no division back. The exponent is lowered by CifrasSign to compensate.
                Str1 = Int(System.Math.Abs(Value) * Cifras * 10 ^ (-Order))
                Str2 = Str1 & "E+" & CStr(Order - CifrasSign)
            End If
        End If
        If Valor < 0 Then
            Str2 = "-" & Str2
        End If
        Multiplos = Str2
    End Function
    ''' <summary>
    ''' Splits at the first case-insensitive match of CharTmp. True returns the text up to and
    ''' including the first character of the match, False returns what follows that character, and
    ''' text with no match comes back unchanged: for "a=b" with "=", the results are "a=" and "b".
    ''' </summary>
    Public Shared Function TrimString(ByVal StrTmp As String, ByVal CharTmp As String, ByVal blnLOrR As Boolean) As String
        Dim Position As Integer
        Position = InStr(1, StrTmp, CharTmp, CompareMethod.Text)
        If Position > 0 Then
            If blnLOrR Then
                Return (Left(StrTmp, Position))
            Else
                Return (Right(StrTmp, Len(StrTmp) - Position))
            End If
        Else
            Return StrTmp
        End If
    End Function
    ''' <summary>
    ''' For an all-positive range the Order argument is max divided by the span, and for an
    ''' all-negative range it is min divided by the span. For example, max 10.5 and min 10 pass 10.5
    ''' / 0.5 = 21. A range touching or crossing zero leaves the result at 0, and the result is
    ''' never below NDefault.
    ''' </summary>
    Public Shared Function CifrasSign(ByVal max As Single, ByVal min As Single, Optional ByVal NDefault As Integer = 2) As Integer
        If min <> max Then
            If min > 0 Then
                CifrasSign = CInt(BVMathFunctions.Order(max / (max - min)))
            ElseIf max < 0 Then
                CifrasSign = CInt(BVMathFunctions.Order(min / (max - min)))
            End If
            If CifrasSign < NDefault Then
                CifrasSign = NDefault
            End If
        Else
            CifrasSign = NDefault
        End If
    End Function
    ''' <summary>
    ''' Writes a degree angle as radians, with the letter p for pi. Multiples of 360, 180, 90 and 45
    ''' become fractions: 720 gives "4*p", 540 gives "3*p" and 225 gives "5*p/4". Any other angle
    ''' gives the decimal radian value, and the sign is added back at the end.
    ''' </summary>
    Public Shared Function DegreeToRadianString(ByVal D As Single) As String
        Dim DegreeTemp As Single
        Dim Str1 As String

        DegreeTemp = System.Math.Abs(D)
        If DegreeTemp = 5.0! Then
            Str1 = "p/36"
        ElseIf DegreeTemp = 0.0! Then
            Str1 = "0"
        ElseIf DegreeTemp = 10.0! Then
            Str1 = "p/18"
        ElseIf DegreeTemp = 15.0! Then
            Str1 = "p/12"
        ElseIf DegreeTemp = 30.0! Then
            Str1 = "p/6"
        ElseIf DegreeTemp = 45.0! Then
            Str1 = "p/4"
        ElseIf DegreeTemp = 60.0! Then
            Str1 = "p/3"
        ElseIf DegreeTemp = 90.0! Then
            Str1 = "p/2"
        ElseIf DegreeTemp = 135.0! Then
            Str1 = "3*p/4"
        ElseIf DegreeTemp = 180.0! Then
            Str1 = "p"
        ElseIf DegreeTemp = 270.0! Then
            Str1 = "3*p/2"
        ElseIf DegreeTemp = 360.0! Then
            Str1 = "2*p"
        ElseIf (DegreeTemp Mod 360.0!) = 0.0! Then
            Str1 = CStr(DegreeTemp / 360.0! * 2.0!) & "*p"
        ElseIf (DegreeTemp Mod 180.0!) = 0.0! Then
            Str1 = CStr(DegreeTemp / 180.0!) & "*p"
        ElseIf (DegreeTemp Mod 90.0!) = 0.0! Then
            Str1 = CStr(DegreeTemp / 90.0!) & "*p/2"
        ElseIf (DegreeTemp Mod 45.0!) = 0.0! Then
            Str1 = CStr(DegreeTemp / 45.0!) & "*p/4"
        Else
            Str1 = CStr(DegreeTemp * System.Math.PI / 180.0!)
        End If
        If D < 0 Then
            Str1 = "-" & Str1
        End If
        DegreeToRadianString = Str1

    End Function

End Class
