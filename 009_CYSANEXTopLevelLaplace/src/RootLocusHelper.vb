' Shared working fields for RootLocusBase.FindMatchingPhase: the current trial angle, its step,
' sine and cosine, and the previous gain.
Imports CYSANEX.Math
<CLSCompliant(True)> _
Public Class RootLocusHelper
    Public Shared intStepC As ComplexUndefinied
    Public Shared KAnterior As Single
    Public Shared intFaseEval As Double
    Public Shared intFaseStep As Double
    Public Shared intFaseSin As Double
    Public Shared intFaseCos As Double
    Public Shared ThereIsRamificationPoint As RootLocusBase.EBranchStatus

End Class
