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
    ''' <summary>
    ''' Each alias below shares its target's value, so Unknown is 0 like None and Right is 1 like
    ''' Rigth.
    ''' </summary>
    Unknown = None
    Right = Rigth
    E = Rigth
    W = Left
    N = Up
    S = Down
    NE = UpperRight
    UpRight = UpperRight
    NW = UpperLeft
    UpLeft = UpperLeft
    SE = DownRight
    SW = DownLeft
End Enum

''' <summary>
''' Rigth is first, so it and its aliases Right and alRight are the default value, 0.
''' </summary>
Public Enum EHAlignment
    Rigth
    Left
    Center
    Right = Rigth
    alRight = Rigth
    alLeft = Left
    alCenter = Center
End Enum

Public Enum EVAlignment
    Top
    Botton
    Center
    Bottom = Botton
    alBottom = Botton
    ''' <summary>
    ''' TopCenter equals Top, so both are 0 and the default.
    ''' </summary>
    TopCenter = Top
    alTop = Top
    alCenter = Center
End Enum
