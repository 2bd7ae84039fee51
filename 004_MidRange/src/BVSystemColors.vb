''' <summary>
''' Keeps a table of colors sized by the enum chosen in the constructor and exposes each entry by a
''' BV2DColors index in three forms: as a Color, as its enum name, or as a packed ARGB integer. All
''' three accessors use that one index type and check it against the array's own bounds, whichever
''' enum set the size.
''' </summary>
Public Class BVSystemColors

    Protected BVColor() As System.Drawing.Color

    Public Sub New(ByVal SisColor As BVSisColorType)

        If SisColor = BVSisColorType.S2D Then
            ' GetValues returns one element per enum member, so using its upper bound as the ReDim
            ' bound gives one slot per member; five members give upper bound 4 and slots 0 to 4.
            ReDim BVColor(System.Enum.GetValues(GetType(BV2DColors)).GetUpperBound(0))
        ElseIf SisColor = BVSisColorType.S3D Then
            ReDim BVColor(System.Enum.GetValues(GetType(BV3DColors)).GetUpperBound(0))
        ElseIf SisColor = BVSisColorType.SSistem Then
            ReDim BVColor(System.Enum.GetValues(GetType(BVSisColors)).GetUpperBound(0))
        End If

    End Sub

    Default Public Property SisColor(ByVal Index As BV2DColors) As System.Drawing.Color
        Get
            ' The range test uses the array length, not the defined enum values, so any integer in
            ' range is accepted.
            If Index <= BVColor.GetUpperBound(0) And Index >= 0 Then
                Return BVColor(Index)
            End If
            Throw New IndexOutOfRangeException
        End Get
        Set(ByVal Value As System.Drawing.Color)
            BVColor(Index) = Value
        End Set
    End Property

    Public ReadOnly Property NameColor(ByVal Index As BV2DColors) As String
        Get
            If Index <= UBound(BVColor) And Index >= 0 Then
                ' The name always comes from BV2DColors, even when the table was sized from
                ' BV3DColors or BVSisColors.
                Return System.Enum.GetName(GetType(BV2DColors), Index)
            End If
            Throw New IndexOutOfRangeException
        End Get

    End Property
    Public Property SysColor(ByVal Index As BV2DColors) As Integer
        Get
            If Index <= UBound(BVColor) And Index >= 0 Then
                ' ToArgb packs alpha, red, green and blue into one Integer, and FromArgb in the
                ' setter unpacks it, so a value read here and written back keeps the same
                ' components.
                Return BVColor(Index).ToArgb
            End If
            Throw New IndexOutOfRangeException
        End Get
        Set(ByVal Value As Integer)
            If Index <= UBound(BVColor) And Index >= 0 Then
                BVColor(Index) = Drawing.Color.FromArgb(Value)
            Else
                Throw New IndexOutOfRangeException
            End If
        End Set
    End Property

End Class
