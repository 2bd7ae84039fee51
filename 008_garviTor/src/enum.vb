Option Strict On
Public Enum EAxisType
    Linear
    Logarithmic
    Decibell
    Degree
    Radians
End Enum

''' <summary>
''' None comes first, so it is the default value of an EDirection.
''' </summary>
Public Enum EDirection
    None
    Rigth
    Left
    Center
    Up
    Down
    UpperRight
    UpperLeft
    DownRight
    DownLeft
End Enum

Public Enum EHAlignment
    Rigth
    Left
    Center
End Enum

Public Enum EVAlignment
    Top
    Botton
    Center
End Enum
