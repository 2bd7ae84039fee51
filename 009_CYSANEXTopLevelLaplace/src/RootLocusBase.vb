' Holds an open-loop function A and a feedback function Beta, and evaluates the closed loop
' A/(1+Beta·A), both numerically through Calc and, when enabled, as a registered parsed expression
' through CalculateAf. Derived classes trace the locus branches through FindNextRoot and
' CalcRootLocus. They rely on shared helpers: CalcPhase sums the singularity angles, CalcK gives
' the gain that places a point on the locus, getstep picks a step size, and FindMatchingPhase
' rotates a step vector until the angle condition holds. FindMatchingPhase keeps its working angle
' and gain in RootLocusHelper's shared fields, and Initialize resets the shared tolerances, so
' this state is common to all instances. A change in A or Beta clears intWasCalculated and is
' forwarded as DataChanged.
Imports CYSANEX.Math
<CLSCompliant(True)> _
Public MustInherit Class RootLocusBase
    Implements MidRange.IOutput, ICloneable, garviTor.IDescribible, ICalcU


    ''' <summary>
    ''' Set to False by OnChange whenever A or Beta reports a change.
    ''' </summary>
    Protected intWasCalculated As Boolean
    Protected intACalc As LaplaceFunction
    Protected intBCalc As LaplaceFunction
    Protected intAf As CYSANEX.TopLevel.Parsing.FunctionBase
    Protected intArea As CYSANEX.Math.Areaf
    Protected intBranchs As List(Of Branch)
    Protected intDesc As garviTor.IdentificableDescribible
    Protected intRfinder As SingularityFinder
    ''' <summary>
    ''' Shared tolerance. CheckPhase uses it in degrees, and GetDirection uses it to snap tiny
    ''' components to zero. Every call to Initialize resets it to 0.0001 for all instances.
    ''' </summary>
    Protected Shared AllowedError As Single
    Protected Shared intSModule As Single
    ''' <summary>
    ''' Gates CalculateAf. While it is False, intAf is never built.
    ''' </summary>
    Protected calcularAf As Boolean = False

    ''' <summary>
    ''' Type of RootLocusHelper.ThereIsRamificationPoint.
    ''' </summary>
    Enum EBranchStatus
        RealPart = 0
        FindingBranchPoint
        FindingBranchOutPoint
        ComplexPart
    End Enum


    Protected MustOverride Function FindNextRoot(ByVal KValue As Single, ByVal KA As ComplexUndefinied, ByVal brn As Branch, ByVal sngsB() As Math.Singularity, ByVal sngsA() As Math.Singularity, ByVal intStep As Single) As Boolean

    Public MustOverride ReadOnly Property Data() As Object Implements MidRange.IOutput.Data
    Public MustOverride Sub CalcRootLocus()

    Public Event DataChanged As garviTor.IDataChangeEvent.DataChangedEventHandler

    Public Sub New()
        MyBase.New()
        Initialize()
    End Sub

    Public Sub New(ByVal A As LaplaceFunction, ByVal Beta As LaplaceFunction)
        ' With no area given, the search area defaults to a fresh Areaf.
        Me.New(A, Beta, New Areaf)
    End Sub

    Public Sub New(ByVal A As LaplaceFunction, ByVal Beta As LaplaceFunction, ByVal FindingArea As Math.Areaf)
        MyBase.New()
        intACalc = A
        intBCalc = Beta
        intArea = FindingArea
        ' Initialize runs before the handlers are attached. A and Beta must not be Nothing,
        ' because the handlers are attached to them directly.
        Initialize()

        AddHandler intACalc.DataChange, AddressOf OnChange
        AddHandler intBCalc.DataChange, AddressOf OnChange
    End Sub




    ''' <summary>
    ''' Called from the constructors. Overrides run before the derived constructor body.
    ''' </summary>
    Protected Overridable Sub Initialize()
        intDesc = New garviTor.IdentificableDescribible("RootLocus", "", "Root Locus", True)
        intSModule = 1
        AllowedError = 0.0001
        intRfinder = New SingularityFinder
        intBranchs = New List(Of Branch)
    End Sub

    Protected Overridable Sub CalculateAf()
        Dim strName As String
        Dim strAlfa As String()
        If calcularAf = False Then Exit Sub
        ' Builds the expression only once: after intAf is set, later calls do nothing. For
        ' example, functions named G and H give the text "G/(1+G*H)", which FunctionManager
        ' registers under "Af".
        If intAf Is Nothing AndAlso Not intACalc Is Nothing AndAlso Not intBCalc Is Nothing Then
            strName = intACalc.Name
            strAlfa = New String() _
            {strName, "/(1+", strName, "*", intBCalc.Name, ")"}
            strName = String.Concat(strAlfa)
            intAf = Parsing.FunctionManager.Add(strName, "Af")
        End If
    End Sub
    ''' <summary>
    ''' Returns a vector of length step that points from BackPoint toward (Sigma, w). A component
    ''' smaller than AllowedError is forced to 0, so a nearly horizontal move becomes exactly
    ''' horizontal.
    ''' </summary>
    Friend Shared Function GetDirection(ByVal [step] As Double, ByVal Sigma As Double, ByVal w As Double, ByVal BackPoint As ComplexUndefinied) As ComplexUndefinied
        Dim ang As Double = CYSANEX.Math.BVMathFunctions.Angle(Sigma - BackPoint.Real, w - BackPoint.Imaginary, False)
        GetDirection.Real = [step] * System.Math.Cos(ang)
        If System.Math.Abs(GetDirection.Real) < AllowedError Then GetDirection.Real = 0
        GetDirection.Imaginary = [step] * System.Math.Sin(ang)
        If System.Math.Abs(GetDirection.Imaginary) < AllowedError Then GetDirection.Imaginary = 0
    End Function

    ''' <summary>
    ''' Searches for a point at distance |Vector| from Pivot where the summed phase of A's and B's
    ''' singularities meets the angle condition for KB's sign. The gain must also move the right
    ''' way: it must rise for KB&gt;0 and fall for KB&lt;0. On success, Vector is replaced by the
    ''' step toward that point and the function returns True. If nothing is found within 200 trials,
    ''' the function falls through and returns False by default.
    ''' </summary>
    Public Shared Function FindMatchingPhase(ByVal KB As Single, ByVal KA As ComplexUndefinied, _
                                             ByVal brn As Branch, _
                                                           ByVal sngsB() As Math.Singularity, _
                                                           ByVal sngsA() As Math.Singularity, _
                                                           ByVal Pivot As ComplexUndefinied, _
                                                           ByRef Vector As ComplexUndefinied) As Boolean
        Dim intIndex As Integer
        Dim sngPhase As Single, sngSigma As Single, sngTrialK As Single, sngLastPhase As Single
        Dim sngVectorModule As Single, tmpKVal As ComplexUndefinied
        sngVectorModule = CSng(Vector.Module)
        ' The working angle, its sine and cosine, and the rotation step live in RootLocusHelper's
        ' shared fields, so they stay after the call returns. Each call reinitialises them from
        ' Vector.
        RootLocusHelper.intFaseEval = Vector.Angle
        RootLocusHelper.intFaseCos = System.Math.Cos(Vector.Angle)
        RootLocusHelper.intFaseSin = System.Math.Sin(Vector.Angle)
        RootLocusHelper.intFaseStep = 0.08267349088394192
        While intIndex < 200
            ' The candidate point is Pivot + |Vector|·(cos θ, sin θ), where θ is the current
            ' RootLocusHelper.intFaseEval.
            sngSigma = CSng(Pivot.Real + sngVectorModule * RootLocusHelper.intFaseCos)
            sngPhase = CSng(CalcPhase(sngsA, sngSigma, _
                                            CSng(Pivot.Imaginary + sngVectorModule * RootLocusHelper.intFaseSin)) _
                        + CalcPhase(sngsB, sngSigma, _
                                                          CSng(Pivot.Imaginary + sngVectorModule * RootLocusHelper.intFaseSin)))
            ' El radian se convierte a sexagesimal
            sngPhase = CSng(Convert(sngPhase))
            If CheckPhase(sngPhase, KB) Then
                tmpKVal = CalcK(KA, sngsA, sngsB, sngSigma, CSng(Pivot.Imaginary + sngVectorModule * RootLocusHelper.intFaseSin))
                sngTrialK = CSng(tmpKVal.Real)
                ' The gain at Pivot is kept in RootLocusHelper.KAnterior. It is compared with the
                ' candidate's gain so the locus advances in the direction of increasing |K|.
                tmpKVal = CalcK(KA, sngsA, sngsB, CSng(Pivot.Real), CSng(Pivot.Imaginary))
                RootLocusHelper.KAnterior = CSng(tmpKVal.Real)
                If KB > 0 And sngTrialK > RootLocusHelper.KAnterior OrElse KB < 0 And sngTrialK < RootLocusHelper.KAnterior Then
                    Vector = GetDirection(sngVectorModule, sngSigma, CSng(Pivot.Imaginary + sngVectorModule * RootLocusHelper.intFaseSin), Pivot)
                    Return True
                Else
                    Stop
                End If
            Else
                ' Only a phase already beyond ±135° causes a rotation. When KB>0 and |phase| is
                ' 135° or less, θ stays the same on the next trial.
                If KB > 0 And (sngPhase > 135 OrElse sngPhase < -135) Then
                    ' Cerrar Angulo
                    If sngPhase * sngLastPhase < 0 Then
                        ' A sign change since the last trial means the ±180° crossing was stepped
                        ' over. The step reverses and shrinks to a third, so a step of 0.09
                        ' becomes −0.02997.
                        RootLocusHelper.intFaseStep *= -0.333
                    ElseIf System.Math.Abs(sngLastPhase) < System.Math.Abs(sngPhase) Then
                    Else
                        ' This branch is reached when |phase| did not grow, meaning the rotation
                        ' moved away from ±180°. When |phase| grew, the empty branch above keeps
                        ' the step unchanged.
                        RootLocusHelper.intFaseStep *= -0.333
                    End If
                    RootLocusHelper.intFaseEval += RootLocusHelper.intFaseStep
                    RootLocusHelper.intFaseCos = System.Math.Cos(RootLocusHelper.intFaseEval)
                    RootLocusHelper.intFaseSin = System.Math.Sin(RootLocusHelper.intFaseEval)
                ElseIf KB < 0 And (sngPhase < 45 OrElse sngPhase > -45) Then
                    Stop
                End If
            End If
            sngLastPhase = sngPhase
            intIndex += 1
        End While
    End Function

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property LaplaceGlobalFeedBackedObject() As CYSANEX.TopLevel.Parsing.FunctionBase
        Get
            ' The getter depends on the derived CalcRootLocus to fill intAf. It can still return
            ' Nothing, for example when calcularAf is False.
            If intAf Is Nothing Then CalcRootLocus()
            Return intAf
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property LaplaceDirectObject() As Laplace.LaplaceFunction
        Get
            Return intACalc
        End Get
        Set(ByVal Value As Laplace.LaplaceFunction)
            ' Detaches from the old function first, so its later changes no longer raise
            ' DataChanged. Nothing is accepted and leaves no handler attached.
            If Not intACalc Is Nothing Then _
                    RemoveHandler intACalc.DataChange, AddressOf OnChange
            intACalc = Value
            If Not intACalc Is Nothing Then _
                    AddHandler intACalc.DataChange, AddressOf OnChange
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property LaplaceFeedbackObject() As Laplace.LaplaceFunction
        Get
            Return intBCalc
        End Get
        Set(ByVal Value As Laplace.LaplaceFunction)
            ' Same rewiring as LaplaceDirectObject, applied to the feedback function.
            If Not intBCalc Is Nothing Then _
                    RemoveHandler intBCalc.DataChange, AddressOf OnChange
            intBCalc = Value
            If Not intBCalc Is Nothing Then _
                    AddHandler intBCalc.DataChange, AddressOf OnChange
        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute( _
        "Area del plano complejo donde se buscará el Lugar de Raíces")> _
    Public Property FindingArea() As CYSANEX.Math.Areaf
        Get
            Return intArea
        End Get
        Set(ByVal Value As CYSANEX.Math.Areaf)
            intArea = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property YRange() As Global.CYSANEX.Math.RangeF
        Get
            ' Delegates to FindingArea, so replacing the area changes what XRange and YRange
            ' return.
            Return intArea.YRange
        End Get
        Set(ByVal Value As Global.CYSANEX.Math.RangeF)
            intArea.YRange = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property XRange() As Global.CYSANEX.Math.RangeF
        Get
            Return intArea.XRange
        End Get
        Set(ByVal Value As Global.CYSANEX.Math.RangeF)
            intArea.XRange = Value
        End Set
    End Property


    Public Property Name() As String Implements garviTor.IDescribible.Name
        Get
            ' The name defaults to "RootLocus", which Initialize sets through intDesc.
            Return intDesc.Name
        End Get
        Set(ByVal Value As String)
            intDesc.Name = Value
        End Set
    End Property

    Public Property BriefDescription() As String Implements garviTor.IDescribible.BriefDescription
        Get
            Return intDesc.BriefDescription
        End Get
        Set(ByVal Value As String)
            intDesc.BriefDescription = Value
        End Set
    End Property

    Public Property Description() As String Implements garviTor.IDescribible.Description
        Get
            Return intDesc.Description
        End Get
        Set(ByVal Value As String)
            intDesc.Description = Value
        End Set
    End Property


    ''' <summary>
    ''' When KValue&gt;0, accepts phases within AllowedError of ±180°, so 179.99995 passes and 179.9
    ''' does not. When KValue≤0, zero included, it accepts phases within ±AllowedError of 0°. Any
    ''' other phase returns False by default.
    ''' </summary>
    Protected Shared Function CheckPhase(ByVal intFase As Single, ByVal KValue As Single) As Boolean
        If KValue > 0 Then
            If intFase = 180 OrElse intFase = -180 Then
                Return True
            ElseIf intFase >= 180 - AllowedError OrElse _
                    intFase <= -180 + AllowedError Then
                Return True
            End If
        Else
            If intFase = 0 Then
                Return True
            ElseIf intFase >= -AllowedError AndAlso _
                   intFase <= AllowedError Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' When both arrays are Nothing, the result is 10, with no division. Otherwise it takes the
    ''' smaller non-zero result of the per-array getstep and divides it by 10. For example, smallest
    ''' moduli of 2 in A and 0.5 in B give 0.05. If every singularity is at the origin, the result
    ''' is 0.
    ''' </summary>
    Public Shared Function getstep(ByVal sngsB() As Math.Singularity, ByVal sngsA() As Math.Singularity) As Single
        Dim sngStep As Single
        If sngsA Is Nothing And sngsB Is Nothing Then Return 10
        If Not sngsA Is Nothing Then getstep = getstep(sngsA)
        If Not sngsB Is Nothing Then
            sngStep = getstep(sngsB)
            If sngStep <> 0 AndAlso (getstep = 0 OrElse sngStep < getstep) Then getstep = sngStep
        End If
        getstep /= 10
    End Function

    ''' <summary>
    ''' Returns the smallest modulus among singularities not at the origin, or 0 when there are
    ''' none. The first such singularity sets the starting value. The array must not be Nothing.
    ''' </summary>
    Public Shared Function getstep(ByVal sngs() As Math.Singularity) As Single
        Dim intIndex As Integer
        For Each sng As Math.Singularity In sngs
            If intIndex = 0 And Not sng.IsAtOrigin Then
                getstep = CSng(sng.Module)
                intIndex += 1
            End If
            If Not sng.IsAtOrigin And sng.Module < getstep Then
                getstep = CSng(sng.Module)
            End If
        Next
    End Function
    Protected Shared Function CalcK(ByVal KA As ComplexUndefinied, _
                                    ByVal sngsA() As Math.Singularity, _
                                    ByVal sngsB() As Math.Singularity, _
                                    ByVal S As ComplexUndefinied) As ComplexUndefinied
        Return CalcK(KA, sngsA, sngsB, CSng(S.Real), CSng(S.Imaginary))
    End Function

    ''' <summary>
    ''' Computes K = −(1/KA)·P(sngsA)/P(sngsB), where P is GetFactorProductsInS evaluated at s =
    ''' Sigma + jw. An array that is Nothing contributes a factor of 1.
    ''' </summary>
    Public Shared Function CalcK(ByVal KA As ComplexUndefinied, _
                                    ByVal sngsA() As Math.Singularity, _
                                    ByVal sngsB() As Math.Singularity, _
                                    ByVal Sigma As Single, _
                                    ByVal w As Single) As ComplexUndefinied
        'Efectuar K=-1/KA * ABCDIF/EFG=0
        Dim tmp As ComplexUndefinied = -BVMathFunctions.Inverse(KA)
        Dim tmpDen As ComplexUndefinied
        'Producto de factores en el numerador.
        If Not sngsA Is Nothing Then
            tmp *= GetFactorProductsInS(sngsA, Sigma, w)
        End If
        If Not sngsB Is Nothing Then
            tmpDen = GetFactorProductsInS(sngsB, Sigma, w)
            If tmpDen.Module = 0 Then Stop
            tmp /= tmpDen
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' Each singularity contributes (s − value)^Order. A singularity of type Polo multiplies the
    ''' product, and any other type divides it. A divisor of zero modulus is skipped, so a point
    ''' exactly on that singularity leaves the product unchanged.
    ''' </summary>
    Protected Shared Function GetFactorProductsInS(ByVal sngs() As Math.Singularity, _
                                          ByVal Sigma As Single, _
                                          ByVal w As Single) As ComplexUndefinied
        Dim sInS As New ComplexUndefinied(1, 0)
        ' Calculamos denominadores
        Dim tmp As ComplexUndefinied
        Dim fct As ComplexUndefinied
        If sngs Is Nothing Then Return sInS
        tmp = New ComplexUndefinied(Sigma, w)
        Dim intIndex As Integer
        For intIndex = 0 To sngs.GetUpperBound(0)
            With sngs(intIndex)
                fct = tmp - .Value
                If .Order > 1 Then
                    fct = BVMathFunctions.Power(fct, New ComplexUndefinied(.Order, 0))
                End If
                If .SingularitieType = SingType.Polo Then
                    sInS *= fct
                Else
                    Try
                        If fct.Module <> 0 Then
                            sInS /= fct
                        End If
                    Catch o As OverflowException
                        ' On overflow, both parts are saturated to Single.MaxValue, and the loop
                        ' still continues with the remaining factors.
                        sInS.Real = Single.MaxValue
                        sInS.Imaginary = Single.MaxValue
                    Catch ex As Exception
                        If garviTor.MessageManager.Send("RootLocusBase", _
                                New garviTor.MessageEventArgs("Podria ser overflow")) Then Stop
                        sInS.Real = Single.MaxValue
                        sInS.Imaginary = Single.MaxValue
                    End Try
                End If
            End With
        Next
        Return sInS
    End Function

    ''' <summary>
    ''' Returns a result in radians. Each singularity adds the angle of (s − singularity) times its
    ''' Order. Polo types subtract this angle and the others add it. When Sigma equals the real
    ''' part, the angle is set to ±π/2 directly. For example, a first-order Polo at 0 with s = j
    ''' gives −π/2. A coincident point counts as +π/2.
    ''' </summary>
    Public Shared Function CalcPhase(ByVal Sings() As Math.Singularity, _
                                     ByVal Sigma As Single, _
                                     ByVal w As Single) As Double
        ' Procesamos Denominador
        Dim intIndex As Integer
        Dim dblAngle As Double
        Dim sngPartialAngle As Double
        If Sings Is Nothing Then Return 0
        For intIndex = 0 To Sings.GetUpperBound(0)
            With Sings(intIndex)
                If Sigma <> .Real Then
                    sngPartialAngle = BVMathFunctions.Angle(Sigma - .Real, w - .Imaginary, False)
                Else
                    If w - .Imaginary >= 0 Then
                        sngPartialAngle = System.Math.PI / 2
                    ElseIf w - .Imaginary < 0 Then
                        sngPartialAngle = -System.Math.PI / 2
                    End If
                End If
                If .Order > 1 Then sngPartialAngle *= .Order
                If .SingularitieType = SingType.Polo Then
                    dblAngle -= sngPartialAngle
                Else
                    dblAngle += sngPartialAngle
                End If
            End With
        Next
        Return dblAngle
    End Function

    ''' <summary>
    ''' Wraps the angle into [−π, π] and returns it in degrees. For example, 4 rad becomes 4 − 2π ≈
    ''' −2.283 rad, which is about −130.8°. A magnitude above 2π first has whole turns removed with
    ''' an integer-division estimate, so 7 becomes 7 − 2π ≈ 0.717.
    ''' </summary>
    Public Shared Function Convert(ByVal Angle As Double) As Double
        If System.Math.Abs(Angle) > System.Math.PI * 2 Then
            Angle -= (CLng(Angle) \ 6) * (System.Math.PI * 2)
        End If
        If Angle > System.Math.PI Then
            Angle -= System.Math.PI * 2
        ElseIf Angle < -System.Math.PI Then
            Angle += System.Math.PI * 2
        End If
        Return Angle * 180 / System.Math.PI
    End Function


    Protected Sub OnChange(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every change is forwarded, but only a change from A or Beta marks the locus as stale.
        If sender Is intACalc OrElse sender Is intBCalc Then intWasCalculated = False
        RaiseEvent DataChanged(sender, e)
    End Sub

    Public Function Calc(ByVal s As Global.CYSANEX.Math.ComplexUndefinied) As Global.CYSANEX.Math.ComplexUndefinied Implements Global.CYSANEX.Math.ICalcU.Calc
        Dim OLA_TMP As Global.CYSANEX.Math.ComplexUndefinied
        OLA_TMP = Me.intACalc.Calc(s)
        ' A(s) is evaluated once and reused in both numerator and denominator. Both functions must
        ' be set.
        Return OLA_TMP / (1.0 + Me.intBCalc.Calc(s) * OLA_TMP)
    End Function



    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone
End Class
