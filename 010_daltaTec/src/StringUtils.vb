' Shared text helpers for fixed-width and Spanish-language output. They spell whole and decimal
' numbers as Spanish words, pad, cut and wrap strings to fixed widths, fill date placeholders,
' read bracketed field templates, build and decode year-and-day codes, and turn amounts into
' zero-padded digit strings and back. Every member is Shared and no state is kept between calls,
' so they can be called in any order. FillLeft and FillRight do the padding for the date,
' day-code, amount and Adjust helpers, and NumberToWord builds each number by recursing on its
' leading digit group and its remainder.
Imports System.Windows.Forms
Imports System
Imports Microsoft.VisualBasic

Public Class StringUtils
    Inherits daltaTec.UtilityBase

    ''' <summary>
    ''' Spells a number in Spanish by recursion: the leading group (millions, thousands, hundreds or
    ''' tens) is spelled with AddEnding False and the remainder with the caller's AddEnding.
    ''' AddEnding False gives prefix forms, where 1 is empty, 20 is "veinti" and tens end in " y ",
    ''' so 1000 yields " mil" and 31 yields "treinta y ". AddEnding True gives standalone forms such
    ''' as "uno", "veinte" and "treinta", so 31 yields "treinta y uno". Range errors return the
    ''' message text instead of words.
    ''' </summary>
    Public Shared Function NumberToWord(ByVal value As Double, Optional ByVal AddEnding As Boolean = False) As String
        'por ejemplo tres toma ta ending o por ejemplo tres con una '
        Dim strWord As String = ""
        Dim aValue() As String
        Dim iParteEntera, iParteFraccion As Long
        Dim strNumber As String
        Try
            ' CInt rounds to a whole number, so any fractional value differs from it and takes
            ' this branch; a value beyond Integer range makes CInt throw, and the Catch logs it
            ' and an empty string is returned.
            If value <> CInt(value) Then
                ' Double.ToString follows the current culture, so a comma separator is turned into
                ' a dot before splitting.
                strNumber = value.ToString.Replace(",", ".")
                aValue = strNumber.Split(".")
                iParteEntera = CLng(aValue(0))
                ' CLng drops leading zeros of the fraction, so 3.25 gives "tres con veinticinco"
                ' while 3.05 reads its fraction as 5.
                iParteFraccion = CLng(aValue(1))
                strWord = NumberToWord(iParteEntera, AddEnding)
                strWord = strWord & " con " & NumberToWord(iParteFraccion, AddEnding)
                Return strWord
            ElseIf value < 0 Then
                ' Negative whole numbers return this message, logged at error priority, instead of
                ' words.
                strWord = "Value must be between 0 and 999,999,999."
                Log("NumberToWord", strWord, LogUtility.PriorityLevel.Error)
                Return strWord
            End If
            ' Both branches share the same range layout; they differ in the word table for 0 to 99
            ' and in how hundreds and exact thousands are finished.
            If AddEnding Then
                Select Case value
                    ' Standalone forms: 1 is "uno", 20 is "veinte" and the tens carry no trailing
                    ' " y ".
                    Case 0 To 99
                        Select Case value
                            Case 0 : strWord = "cero"
                            Case 1 : strWord = "uno"
                            Case 2 : strWord = "dos"
                            Case 3 : strWord = "tres"
                            Case 4 : strWord = "cuatro"
                            Case 5 : strWord = "cinco"
                            Case 6 : strWord = "seis"
                            Case 7 : strWord = "siete"
                            Case 8 : strWord = "ocho"
                            Case 9 : strWord = "nueve"
                            Case 10 : strWord = "diez"
                            Case 11 : strWord = "once"
                            Case 12 : strWord = "doce"
                            Case 13 : strWord = "trece"
                            Case 14 : strWord = "catorce"
                            Case 15 : strWord = "quince"
                            Case 16 : strWord = "dieciséis"
                            Case 17 : strWord = "diecisiete"
                            Case 18 : strWord = "dieciocho"
                            Case 19 : strWord = "diecinueve"
                            Case 20 : strWord = "veinte"
                            Case 30 : strWord = "treinta"
                            Case 40 : strWord = "cuarenta"
                            Case 50 : strWord = "cincuenta"
                            Case 60 : strWord = "sesenta"
                            Case 70 : strWord = "setenta"
                            Case 80 : strWord = "ochenta"
                            Case 90 : strWord = "noventa"
                            Case Else
                                ' Every multiple of ten is listed above, so only values with a
                                ' nonzero unit digit reach here; 25 becomes NumberToWord(20,
                                ' False) "veinti" plus "cinco", giving "veinticinco", and 34
                                ' becomes "treinta y " plus "cuatro".
                                If value Mod 10 <> 0 Then
                                    strWord = NumberToWord(Int(value / 10) * 10, False) & NumberToWord(value Mod 10, AddEnding)
                                End If
                        End Select
                    ' Branch order matters: exact 100 first, then 501 to 599 and 500 before the
                    ' generic exact-hundreds rule, then 101 to 199, then the rest; 234 falls to
                    ' the last case and gives "dos" & "cientos " & NumberToWord(34, True),
                    ' "doscientos treinta y cuatro".
                    Case 100 To 999
                        If value = 100 Then
                            strWord = "cien"
                        ElseIf (value - 500) < 100 And (value - 500) > 0 Then
                            strWord = "quinientos " & NumberToWord(value Mod 100, AddEnding)
                        ElseIf value = 500 Then
                            strWord = "quinientos "
                        ElseIf value Mod 100 = 0 Then
                            strWord = NumberToWord(Int(value / 100), False) & "cientos"
                        ElseIf (value - 100) < 100 Then
                            ' The hundreds digit here is 1, which is empty in prefix form, so 115
                            ' gives "ciento quince".
                            strWord = NumberToWord(Int(value / 100), False) & "ciento " & NumberToWord(value Mod 100, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 100), False) & "cientos " & NumberToWord(value Mod 100, AddEnding)
                        End If
                    ' Exact thousands end in " mil " with a trailing space; every other case here
                    ' builds the same string from the thousands count in prefix form, " mil " and
                    ' the spelled remainder, so 2500 gives "dos mil quinientos ".
                    Case 1000 To 999999
                        If value Mod 1000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil "
                        ElseIf value Mod 100 = 0 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        ElseIf value Mod 1000 > 99 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        End If
                    ' Exact millions end in " millón"; every other case appends " millón " and the
                    ' spelled remainder, so 3000250 gives "tres millón doscientos cincuenta".
                    Case 1000000 To 999999999
                        If value Mod 1000000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón"
                        ElseIf value Mod 1000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        ElseIf value Mod 100 = 0 And value Mod 1000000 < 999 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        ElseIf value Mod 1000000 > 99 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        End If
                    Case Else
                        ' Whole values from 1,000,000,000 up to the Integer limit end here; larger
                        ' ones have already thrown in CInt.
                        strWord = "Value must be between 0 and 999,999,999."
                        Log("NumberToWord", strWord, LogUtility.PriorityLevel.Error)
                        Return strWord
                End Select
            Else
                ' Prefix forms: 1 is empty so a count of one before "ciento", " mil" or " millón"
                ' disappears, 20 is "veinti" and the tens end in " y " ready for a unit digit.
                Select Case value
                    Case 0 : strWord = "cero"
                    Case 1 : strWord = ""
                    Case 2 : strWord = "dos"
                    Case 3 : strWord = "tres"
                    Case 4 : strWord = "cuatro"
                    Case 5 : strWord = "cinco"
                    Case 6 : strWord = "seis"
                    Case 7 : strWord = "siete"
                    Case 8 : strWord = "ocho"
                    Case 9 : strWord = "nueve"
                    Case 10 : strWord = "diez"
                    Case 11 : strWord = "once"
                    Case 12 : strWord = "doce"
                    Case 13 : strWord = "trece"
                    Case 14 : strWord = "catorce"
                    Case 15 : strWord = "quince"
                    Case 16 : strWord = "dieciseis"
                    Case 17 : strWord = "diecisiete"
                    Case 18 : strWord = "dieciocho"
                    Case 19 : strWord = "diecinueve"
                    Case 20 : strWord = "veinti"
                    Case 30 : strWord = "treinta y "
                    Case 40 : strWord = "cuarenta y "
                    Case 50 : strWord = "cincuenta y "
                    Case 60 : strWord = "sesenta y "
                    Case 70 : strWord = "setenta y "
                    Case 80 : strWord = "ochenta y "
                    Case 90 : strWord = "noventa y "
                    ' Exact tens are matched first, so only non-multiples of ten reach this case;
                    ' 31 gives "treinta y " plus NumberToWord(1, False), which is empty.
                    Case 21 To 99
                        If value Mod 10 <> 0 Then
                            strWord = NumberToWord(Int(value / 10) * 10, False) & NumberToWord(value Mod 10, AddEnding)
                        End If
                    ' Exact hundreds such as 300 become "tres" & "cientos" before the 101 to 199
                    ' and 501 to 599 rules are tried.
                    Case 100 To 999
                        If value = 100 Then
                            strWord = "cien"
                        ElseIf value Mod 100 = 0 Then
                            strWord = NumberToWord(Int(value / 100), False) & "cientos"
                        ElseIf (value - 100) < 100 Then
                            strWord = NumberToWord(Int(value / 100), False) & "ciento "
                            ' A remainder with no unit digit, such as 120, is spelled with the
                            ' standalone table so it reads "ciento veinte" rather than "ciento
                            ' veinti"; other remainders, such as 125, use the prefix table and
                            ' give "ciento veinticinco".
                            If value Mod 100 Mod 10 = 0 Then
                                strWord &= NumberToWord(value Mod 100, True) 'Con el uno
                            Else
                                strWord &= NumberToWord(value Mod 100, False)
                            End If
                        ElseIf (value - 500) < 100 And (value - 500) > 0 Then
                            strWord = "quinientos " & NumberToWord(value Mod 100, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 100), False) & "cientos " & NumberToWord(value Mod 100, AddEnding)
                        End If
                    ' Same construction as the standalone branch, except that exact thousands end
                    ' in " mil" with no trailing space.
                    Case 1000 To 999999
                        If value Mod 1000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil"
                        ElseIf value Mod 100 = 0 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        ElseIf value Mod 1000 > 99 Then
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 1000), False) & " mil " & NumberToWord(value Mod 1000, AddEnding)
                        End If
                    ' Same construction as the standalone millions branch; 1000000 gives " millón"
                    ' because a count of one is empty in prefix form.
                    Case 1000000 To 999999999
                        If value Mod 1000000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón"
                        ElseIf value Mod 1000 = 0 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        ElseIf value Mod 100 = 0 And value Mod 1000000 < 999 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        ElseIf value Mod 1000000 > 99 Then
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        Else
                            strWord = NumberToWord(Int(value / 1000000), False) & " millón " & NumberToWord(value Mod 1000000, AddEnding)
                        End If
                    Case Else
                        strWord = "Value must be between 0 and 999,999,999."
                        Log("NumberToWord", strWord, LogUtility.PriorityLevel.Error)
                        Return strWord
                End Select
            End If
        Catch ex As Exception
            ' On any exception the value is logged and whatever strWord held, usually its empty
            ' start value, is returned.
            Log("NumberToWord", "Error al converitir numero a palabra:" & value, ex)
        End Try
        Return strWord
    End Function

    ''' <summary>
    ''' Replaces a date placeholder in OriginalString with currentDate's digits, using the long
    ''' pattern (default ddmmaaaa) when present and otherwise the short one (default ddmmaa). The
    ''' pattern itself is rewritten key by key, so day 7 and month 3 turn ddmmaaaa into 0703
    ''' followed by the four-digit year, and that text replaces every occurrence of the chosen
    ''' pattern. When neither pattern occurs the string comes back unchanged.
    ''' </summary>
    Public Shared Function ConvertStringDateToString(ByVal currentDate As Date, ByVal OriginalString As String, Optional ByVal DateToReplace As String = "ddmmaaaa", Optional ByVal ShortDateToReplace As String = "ddmmaa") As String
        Dim MonthKey As String
        Dim htblDatesReplacement As New Dictionary(Of String, String)
        ' Month and day are zero-padded to two digits; cutoversize is False, so nothing is cut.
        htblDatesReplacement.Add("mm", StringUtils.FillLeft(currentDate.Month.ToString, "0", 2, False, "..."))
        htblDatesReplacement.Add("dd", StringUtils.FillLeft(currentDate.Day.ToString, "0", 2, False, "..."))
        If OriginalString.Contains(DateToReplace) Then
            htblDatesReplacement.Add("aaaa", currentDate.Year)
            DateToReplace = DateToReplace
        ElseIf OriginalString.Contains(ShortDateToReplace) Then
            ' Substring(2) keeps the last two digits of a four-digit year.
            htblDatesReplacement.Add("aa", currentDate.Year.ToString.Substring(2))
            DateToReplace = ShortDateToReplace
        End If
        Dim ReplacedDate As String = DateToReplace
        If DateToReplace <> "" Then

            ' Keys are replaced only inside the pattern copy, so a key such as "mm" never touches
            ' other text in OriginalString; the inserted values are digits, so a later key cannot
            ' match text produced by an earlier one.
            For Each MonthKey In htblDatesReplacement.Keys
                ReplacedDate = ReplacedDate.Replace(MonthKey, htblDatesReplacement.Item(MonthKey).ToString())
            Next
        End If

        ' DateToReplace now holds whichever pattern was chosen; with neither pattern present, the
        ' Else replaces the absent short pattern and changes nothing.
        If OriginalString.Contains(DateToReplace) Then
            OriginalString = OriginalString.Replace(DateToReplace, ReplacedDate)
        Else
            OriginalString = OriginalString.Replace(ShortDateToReplace, ReplacedDate)
        End If
        Return OriginalString
    End Function

    ''' <summary>
    ''' Left-pads original with the first character of Fill up to Lenght, so "7" with "0" and 3
    ''' gives "007". A longer string is returned as is, or with cutoversize is cut to Lenght
    ''' characters ending in OversizeIdentifier, so "ABCDEFGH" at 6 gives "ABC..."; that cut needs
    ''' Lenght at least the identifier's length, or Remove throws.
    ''' </summary>
    Public Shared Function FillLeft(ByVal original As String, ByVal Fill As String, ByVal Lenght As Integer, Optional ByVal cutoversize As Boolean = False, Optional ByVal OversizeIdentifier As String = "...") As String
        If original.Length > Lenght Then
            If cutoversize Then
                Return original.Remove(Lenght - OversizeIdentifier.Length) & OversizeIdentifier
            Else
                Return original
            End If
        Else
            If original.Length = Lenght Then
                Return original
            Else
                Return StrDup(Lenght - original.Length, Fill) & original
            End If
        End If
    End Function

    ''' <summary>
    ''' Space-padded overload of FillLeft with the same oversize rules.
    ''' </summary>
    Public Shared Function FillLeft(ByVal original As String, ByVal Lenght As Integer, Optional ByVal cutoversize As Boolean = False, Optional ByVal OversizeIdentifier As String = "...") As String
        Return FillLeft(original, " ", Lenght, cutoversize, OversizeIdentifier)
    End Function

    Public Shared Function RemoveNewLines(ByVal original As String, Optional ByVal ReplaceWith As String = "") As String
        Dim strReturn As String

        ' CRLF pairs are replaced first so each pair becomes one ReplaceWith rather than two; "a",
        ' CRLF, "b" with a space gives "a b".
        strReturn = original.Replace(vbCrLf, ReplaceWith)
        strReturn = strReturn.Replace(vbCr, ReplaceWith)
        strReturn = strReturn.Replace(vbLf, ReplaceWith)
        Return strReturn
    End Function

    ''' <summary>
    ''' Space-padded overload of FillRight with the same oversize rules.
    ''' </summary>
    Public Shared Function FillRight(ByVal original As String, ByVal Lenght As Integer, Optional ByVal cutoversize As Boolean = False, Optional ByVal OversizeIdentifier As String = "...") As String
        Return FillRight(original, " ", Lenght, cutoversize, OversizeIdentifier)
    End Function

    ''' <summary>
    ''' Mirror of FillLeft: pads on the right with the first character of Fill, and for oversize
    ''' input either returns it unchanged or keeps the start and ends it in OversizeIdentifier at
    ''' the same cut point.
    ''' </summary>
    Public Shared Function FillRight(ByVal original As String, ByVal Fill As String, ByVal Lenght As Integer, Optional ByVal cutoversize As Boolean = False, Optional ByVal OversizeIdentifier As String = "...") As String

        If original.Length > Lenght Then
            If cutoversize Then
                Return original.Remove(Lenght - OversizeIdentifier.Length) & OversizeIdentifier
            Else
                Return original
            End If
        Else
            If original.Length = Lenght Then
                Return original
            Else
                Return original & StrDup(Lenght - original.Length, Fill)
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans original for bracketed fields and records each in the two caller-owned dictionaries.
    ''' htblFieldsLenghts maps the full field text to its declared length: 0 without the identifier,
    ''' or -1 when the text after it is not numeric. htblFieldsReplace maps the field minus its
    ''' length part to the full field. For "Hola [NOMBRE@10] [FECHA]" the lengths are [NOMBRE@10]=10
    ''' and [FECHA]=0, and [NOMBRE] maps to [NOMBRE@10]. Dictionary.Add throws on a repeated field
    ''' or an existing key, and an opening bracket with no closing one makes Substring throw;
    ''' otherwise the result is True.
    ''' </summary>
    Public Shared Function ParseFieldStrings(ByVal original As String, ByVal htblFieldsLenghts As Dictionary(Of String, Integer), ByVal htblFieldsReplace As Dictionary(Of String, String), Optional ByVal StartFieldBracket As String = "[", Optional ByVal EndFieldBracket As String = "]", Optional ByVal LenghtFieldIdentifier As String = "@") As Boolean
        Dim MatchedField As String = ""
        Dim fieldLenght As Integer
        Dim baseField As String = ""
        Dim startpos = 0
        Dim ePosBrackets As Integer
        Dim sPosLenght As Integer
        Dim ParsedSuccessfully As Boolean
        Dim lenghtString As String

        Do
            fieldLenght = 0
            startpos = original.IndexOf(StartFieldBracket, startpos)
            If startpos >= 0 Then
                ePosBrackets = original.IndexOf(EndFieldBracket, startpos)
                ' The field runs from the opening bracket through the first closing bracket after
                ' it, brackets included.
                MatchedField = original.Substring(startpos, ePosBrackets - startpos + 1)
                If MatchedField.Contains(LenghtFieldIdentifier) Then
                    ' Everything after the first identifier, minus closing brackets, is the length
                    ' text: "[NOMBRE@10]" gives "10".
                    lenghtString = MatchedField.Substring(MatchedField.IndexOf(LenghtFieldIdentifier) + 1)
                    lenghtString = lenghtString.Replace(EndFieldBracket, "")
                    If IsNumeric(lenghtString) Then
                        fieldLenght = lenghtString
                    Else
                        fieldLenght = -1
                    End If
                    sPosLenght = MatchedField.IndexOf(LenghtFieldIdentifier)
                    ' This slice runs from the identifier up to, but not including, the last
                    ' character, giving "@10"; removing it leaves "[NOMBRE]".
                    lenghtString = MatchedField.Substring(sPosLenght, MatchedField.Length - sPosLenght - 1)

                    baseField = MatchedField.Replace(lenghtString, "")
                Else
                    baseField = MatchedField
                End If
                htblFieldsLenghts.Add(MatchedField, fieldLenght)
                htblFieldsReplace.Add(baseField, MatchedField)
            Else
                Exit Do
            End If
            ' The next search starts at this field's closing bracket; the loop ends when that
            ' bracket is the final character or no further opening bracket is found.
            startpos = ePosBrackets
        Loop While startpos < original.Length - 1
        ParsedSuccessfully = True
        ParseFieldStrings = ParsedSuccessfully
    End Function

    ''' <summary>
    ''' Forces original to exactly Lenght characters. Shorter text is right-padded with spaces, and
    ''' longer text is cut, ending in "..." when Lenght is above 3 and SimbolizeShrink is True.
    ''' "Documento" at 6 gives "Doc...", while at 3 it gives "Doc" with no dots.
    ''' </summary>
    Public Shared Function Adjust(ByVal original As String, ByVal Lenght As Integer, Optional ByVal SimbolizeShrink As Boolean = True) As String
        If original.Length > Lenght Then
            If Lenght > 3 And SimbolizeShrink Then
                Return original.Remove(Lenght - 3) & "..."
            Else
                Return original.Remove(Lenght)
            End If
        ElseIf original.Length < Lenght Then
            Return FillRight(original, " ", Lenght, False, "...")
        Else
            Return original
        End If
    End Function

    ''' <summary>
    ''' Breaks original into Lenght-sized pieces, and each piece after the first starts a new line
    ''' that opens with Padding spaces; "ABCDEFG" at 3 with padding 2 gives "ABC", then "  DEF",
    ''' then "  G". Text shorter than Lenght comes back unchanged, and any exception in the loop
    ''' also returns original. Lenght must be positive because pos advances only by Lenght.
    ''' </summary>
    Public Shared Function Wrapt(ByVal original As String, ByVal Lenght As Integer, ByVal Padding As Integer) As String
        Dim pos As Integer
        Dim strWrapt As String = ""
        If original.Length < Lenght Then
            strWrapt = original
        Else
            Try
                Do While pos < original.Length
                    If pos + Lenght <= original.Length Then
                        strWrapt += original.Substring(pos, Lenght)
                    Else
                        strWrapt += original.Substring(pos)
                    End If
                    ' A break is added only while text remains after this piece, so a length that
                    ' is an exact multiple of Lenght ends without a trailing break.
                    If pos < original.Length - Lenght Then
                        strWrapt &= vbCrLf & New String(" "c, Padding)
                    End If
                    pos += Lenght
                Loop
            Catch ex As Exception
                strWrapt = original
            End Try
        End If
        Return strWrapt
    End Function

    ''' <summary>
    ''' Right-pads str with the first character of X up to n characters. Unlike FillRight it never
    ''' cuts, and Len treats Nothing as length 0, so a Nothing str yields n pad characters.
    ''' </summary>
    Public Shared Function CompleteRightWithX(ByVal str As String, ByVal X As String, ByVal n As Integer) As String
        If Len(str) >= n Then
            Return str
        Else
            Dim s As String = New String(CChar(X), n - Len(str))
            Return str & s
        End If
    End Function

    ''' <summary>
    ''' Left-padding counterpart of CompleteRightWithX with the same rules, so "45" with "0" and 5
    ''' gives "00045".
    ''' </summary>
    Public Shared Function CompleteWithX(ByVal str As String, ByVal X As String, ByVal n As Integer) As String
        If Len(str) >= n Then
            Return str
        Else
            Dim s As String = New String(CChar(X), n - Len(str))
            Return s & str
        End If
    End Function

    ''' <summary>
    ''' Builds a day code. A year up to 1999 contributes its last two digits, and a later year its
    ''' last two digits plus 100; the day of the year follows, padded to three digits. Day 45 of a
    ''' pre-2000 year ending in 98 gives "98045", and day 45 of a later year ending in 21 gives
    ''' "121045", so codes from 2000 on are one character longer.
    ''' </summary>
    Public Shared Function ConvertDateToJulian(ByVal Day As Date) As String
        'Esta funcion cambia una fecha a julianas
        Dim output As Integer
        Dim julian As String
        Select Case Day.Year
            Case Is <= 1999
                julian = Right(Day.Year, 2)
            Case Else
                output = CInt(Right(Day.Year, 2)) + 100
                julian = output
        End Select
        Return julian & FillLeft(Day.DayOfYear.ToString, "0", 3, False, "...")
    End Function

    ''' <summary>
    ''' Encodes monto as a digit string without a separator, using a format of the form nE+mD,
    ''' meaning n integer digits and m decimal digits. With "10E+2D", 123.4 becomes "123" &amp;
    ''' "40", left-padded with zeros to 12 characters: "000000012340". The result goes into
    ''' strCurrency with True returned; non-numeric digit counts or an exception give False.
    ''' </summary>
    Public Shared Function ConvertToStringCurrency(ByVal monto As Decimal, ByVal format As String, ByRef strCurrency As String) As Boolean
        Try

            Dim digitsFormat() As String = format.Split("+")
            If digitsFormat.Length <> 2 OrElse Not digitsFormat(0).EndsWith("E") OrElse Not digitsFormat(1).EndsWith("D") Then
                ' A format not shaped like nE+mD only calls Debugger.Break and execution
                ' continues; with fewer than two parts, the access to the second part throws and
                ' the Catch leads to False.
                Debugger.Break()
            End If
            digitsFormat(0) = digitsFormat(0).Remove(digitsFormat(0).Length - 1)
            digitsFormat(1) = digitsFormat(1).Remove(digitsFormat(1).Length - 1)
            If IsNumeric(digitsFormat(0)) AndAlso IsNumeric(digitsFormat(1)) Then
                ' Decimal.ToString follows the current culture, so a comma separator is turned
                ' into a dot before the split into integer and decimal digits.
                strCurrency = monto.ToString.Replace(",", ".")
                Dim parts As String() = strCurrency.Split(".")
                If parts.Length = 2 Then
                    ' Decimal digits are right-padded to m but never cut, so extra decimals
                    ' lengthen the result.
                    strCurrency = FillLeft(parts(0) & FillRight(parts(1), "0", CInt(digitsFormat(1)), False), "0", CInt(digitsFormat(0)) + CInt(digitsFormat(1)), False)
                Else
                    ' Whole amounts get two literal zeros as their decimal part.
                    strCurrency = FillLeft(parts(0) & "00", "0", CInt(digitsFormat(0)) + CInt(digitsFormat(1)), False)
                End If
                Return True
            End If
        Catch ex As Exception
            Log("", "Error al convertir monto en string monto", ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reverses ConvertToStringCurrency: the first n characters of strIn are the integer part, and
    ''' the rest is divided by 10^m. "000000012340" with "10E+2D" gives 123 + 40/100 = 123.4 in
    ''' monto. Returns True on success; on an exception it logs and reaches the end, returning
    ''' False.
    ''' </summary>
    Public Shared Function ConvertToCurrency(ByVal strIn As String, ByVal format As String, ByRef monto As Decimal) As Boolean
        Dim integerDigits As Integer
        Dim decimals As Decimal
        Try

            Dim digitsFormat() As String = format.Split("+")
            If digitsFormat.Length <> 2 OrElse Not digitsFormat(0).EndsWith("E") OrElse Not digitsFormat(1).EndsWith("D") Then
                Debugger.Break()
            End If
            digitsFormat(0) = digitsFormat(0).Remove(digitsFormat(0).Length - 1)
            digitsFormat(1) = digitsFormat(1).Remove(digitsFormat(1).Length - 1)
            ' The integer part passes through an Integer, so a value beyond Integer range throws
            ' and ends in the Catch.
            integerDigits = strIn.Remove(CInt(digitsFormat(0)))
            decimals = strIn.Substring(CInt(digitsFormat(0))) / (10 ^ digitsFormat(1))
            monto = integerDigits + decimals
            Return True
        Catch ex As Exception
            Log("ConvertToCurrency", "Error al parsear importe", ex)
        End Try
    End Function

    ''' <summary>
    ''' String-input form of ConvertDateToJulian. Grego is parsed by CDate under the current
    ''' culture, and the year prefix follows the same up-to-1999 rule. The day part is the offset
    ''' from the last day of the previous year, formatted with "000".
    ''' </summary>
    <Obsolete()> _
    Public Shared Function CGregoJulian(ByVal Grego As String) As String
        'Esta funcion cambia una fecha a julianas
        Dim Day As Date = CDate(Grego)
        Dim output As Integer
        Dim julian As String
        Select Case Year(CDate(Grego))
            Case Is <= 1999
                julian = Right(Year(CDate(Grego)), 2)
            Case Else
                output = CInt(Right(Year(CDate(Grego)), 2)) + 100
                julian = output
        End Select
        Return julian & Format(Day - DateSerial(Year(Day) - 1, 12, 31), "000")
    End Function

    ''' <summary>
    ''' Decodes a day code into a date string. The last three characters are the day of the year,
    ''' and the year is 2000 plus two digits: from a 5-character code it is the number divided by
    ''' 1000, otherwise the second and third characters. "121045" and "21045" both give day 45 of
    ''' 2021. Days 1 to 365, or 366 in a leap year, produce the date, converted to text by the
    ''' current culture; anything else returns an empty string.
    ''' </summary>
    Public Shared Function CJulianGrego(ByVal JulDay As String) As String
        ' Cambia fechas julianas a fechas gregorianas
        Dim Date_julian As String = ""
        Dim Day As Integer = CInt(Right(JulDay, 3))
        Dim iYear As Object
        If Len(JulDay) = 5 Then
            iYear = 2000 + CLng(JulDay) \ 1000
        Else
            Dim strYear As String = Left(JulDay, 3)
            iYear = 2000 + CInt(Right(strYear, 2))
        End If
        ' A leap year is divisible by 4 but not by 100, or divisible by 400.
        If (Day > 0 And Day < 366) Or (Day = 366 And ((iYear Mod 4 = 0 And iYear Mod 100 <> 0) Or _
                       iYear Mod 400 = 0)) Then
            Date_julian = DateSerial(iYear, 1, Day)
        End If
        Return Date_julian
    End Function

End Class
