''' <summary>
''' Placement flags where corners are sums, e.g. TopLeft 5 = Top 4 + Left 1.
''' </summary>
Public Enum ePlacement
    Left = 1
    Right = 2
    Top = 4
    Bottom = 8
    TopLeft = 5
    TopRight = 6
    BottomLeft = 9
    BottomRight = 10
End Enum
