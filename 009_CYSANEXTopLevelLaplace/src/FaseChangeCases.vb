''' <summary>
''' KMinus and KPlus are exact hits; the cases above 3 are sign changes refined by stepping.
''' </summary>
<CLSCompliant(True)> _
Public Enum FaseChangeCases
    KMinus = 1
    KPlus = 2
    TurnToKMinus = 4
    TurnToKPlus = 5
    TurnToKMinusHorizontal = 6
    TurnToKPlusHorizontal = 7
End Enum
