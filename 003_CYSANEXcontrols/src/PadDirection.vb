''' <summary>
''' Directions Up, Down, Right and Left, with None meaning no direction.
''' </summary>
<CLSCompliant(True)> _
Public Enum PadDirection
    None
    Up
    Down
    Right
    Left
End Enum
