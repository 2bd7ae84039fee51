''' <summary>
''' Enum with two values; Real and Imaginary are aliases that share the values of Plus and Minus.
''' </summary>
<CLSCompliant(True)> _
Public Enum ConstantSign
    Plus
    Minus
    Real = Plus
    Imaginary = Minus
End Enum
