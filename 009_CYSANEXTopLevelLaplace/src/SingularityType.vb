''' <summary>
''' Enum with four values; the last three names are aliases that share the values of KPlus, KMinus
''' and Both.
''' </summary>
<CLSCompliant(True)> _
Public Enum SingularityType
    KPlus
    KMinus
    [Shared]
    Both
    PartOfTheReal = KPlus
    CompletePartOfTheImaginary = KMinus
    Composite = Both
End Enum
