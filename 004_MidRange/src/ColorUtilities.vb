' Reports whether a Color corresponds to a KnownColor and, if so, returns that name; any other
' color yields the text "UnknownColor".
Imports System.Drawing.Color
Imports System.Drawing.KnownColor

Public Class ColorUtilities

    Function IsKnowColor(ByVal TestedColor As System.Drawing.Color) As Boolean
        ' ToKnownColor returns 0 for colors built from raw ARGB values, even when the values match
        ' a named color.
        If TestedColor.ToKnownColor = 0 Then Return False
        Return True
    End Function

    Function GetColorName(ByVal TestedColor As System.Drawing.Color) As String
        If IsKnowColor(TestedColor) Then
            Dim knownColorValue As System.Drawing.KnownColor = TestedColor.ToKnownColor
            Return knownColorValue.ToString
        End If
        Return "UnknownColor"
    End Function

End Class
