' Traces a root locus by scanning a square of the complex plane for points where the summed phase
' of both Laplace functions' singularities is near 0 or ±180 degrees. Those points go into
' separate candidate lists for negative and positive gain. CalcRootLocus runs three narrowing
' scans around the area centre and seeds one branch per pole count of each function. FindNextRoot
' then chains each branch to its nearest remaining candidates until it leaves the window. Scans
' append to the shared lists and FindNextRoot removes what it takes, so a point claimed by one
' branch is not offered to later ones.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports garviTor, CYSANEX.TopLevel.Parsing, CYSANEX.Math

Partial Public Class RootLocus2
    Inherits CYSANEX.TopLevel.Laplace.RootLocusBase

    ' No initialisers: Initialize, run from the base constructor, sets the ones it uses.
    Protected intNumberOfPoints As Single
    ''' <summary>
    ''' Candidate points for the positive-gain locus (phase near ±180), filled by the scans and
    ''' consumed by FindNextRoot.
    ''' </summary>
    Protected intLRVectorPlus As List(Of ComplexUndefinied)
    ''' <summary>
    ''' Candidate points for the negative-gain locus (phase near 0), filled and consumed the same
    ''' way.
    ''' </summary>
    Protected intLRVectorMinus As List(Of ComplexUndefinied)
    ''' <summary>
    ''' Phase grid from the most recent scan; CalcRootLocus and GetComplexPlain overwrite it.
    ''' </summary>
    Protected PlanoComplejo As ComplexPolar(,)
    ''' <summary>
    ''' Checked before each scan column; when True the scan ends early and returns a partly filled
    ''' grid.
    ''' </summary>
    Protected blnStop As Boolean

    Public Sub New()
        MyBase.New()

    End Sub
    Public Sub New(ByVal A As CYSANEX.TopLevel.Laplace.LaplaceFunction, ByVal Beta As CYSANEX.TopLevel.Laplace.LaplaceFunction)
        MyBase.New(A, Beta)
    End Sub
    Public Sub New(ByVal A As CYSANEX.TopLevel.Laplace.LaplaceFunction, ByVal Beta As CYSANEX.TopLevel.Laplace.LaplaceFunction, ByVal FindingArea As Areaf)
        MyBase.New(A, Beta, FindingArea)
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        calcularAf = True
        ' The scans use this as the default grid resolution.
        intNumberOfPoints = 70.0!
        intLRVectorMinus = New List(Of ComplexUndefinied)
        intLRVectorPlus = New List(Of ComplexUndefinied)
    End Sub


    ''' <summary>
    ''' Hidden from property grids; reading it runs the full calculation the first time, then
    ''' returns the branches as an array.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property Data() As Object
        Get
            If Not intWasCalculated Then CalcRootLocus()
            Data = intBranchs.ToArray
        End Get
    End Property


    ''' <summary>
    ''' Real-axis points are stored once; any other point is stored with its conjugate, so a point
    ''' found above the axis also appears mirrored below it.
    ''' </summary>
    Private Sub AddPoint(ByVal s As ComplexUndefinied, ByVal KPlus As Boolean)
        If KPlus Then
            intLRVectorPlus.Add(s)

            If s.Imaginary <> 0.0# Then intLRVectorPlus.Add(s.GetConjugated)
        Else
            intLRVectorMinus.Add(s)
            If s.Imaginary <> 0.0# Then intLRVectorMinus.Add(s.GetConjugated)
        End If
    End Sub

    Public Overrides Sub CalcRootLocus()
        ' Results are cached; to recompute, intWasCalculated must be cleared first, since the
        ' lists and branches are only reset below.
        If intWasCalculated Then Return
        intBranchs.Clear()
        intLRVectorPlus.Clear()
        intLRVectorMinus.Clear()

        Dim C As ComplexUndefinied

        '1) Requerir area
        C = New ComplexUndefinied(intArea.XRange.Center, intArea.YRange.Center)


        'Para x Cantidad limide de veces. Lograr precision
        '2) Calcular resultado en area requerida
        Dim DXMax As Single = intArea.XRange.dx * 2
        ' The first pass spans twice XRange.dx.
        Dim DXMin As Single = intArea.XRange.dx

        ' Three passes narrow the scan. With XRange.dx = 10 the windows are 20/10, then 10/5,
        ' then 5/2.5. Every pass adds to the point lists, but PlanoComplejo keeps only the
        ' last grid. Each pass skips the inner window that the next, finer pass scans, so the
        ' last pass, with none after it, scans its whole window.
        For I As Integer = 0 To 2
            PlanoComplejo = FindLdRinPlain_PhaseChange_Onion(C, DXMax, If(I = 2, 0.0!, DXMin), intNumberOfPoints)
            DXMax = DXMin
            DXMin = DXMax / 2.0!
        Next

        '3) Crear los vectores con los singularitie
        CreateBranchs()


        ' Each branch is extended twice, once per gain sign, from the same shared lists, so branch
        ' order decides which branch gets contested points.
        For I As Integer = 0 To intBranchs.Count - 1
            If Not FindNextRoot(C, intArea.XRange.dx * 2.0!, ConstantSign.Plus, intBranchs(I)) Then
                MessageManager.Send(Me, New MessageEventArgs("No se encontraron Polos para la rama positiva"))
            End If

            If Not FindNextRoot(C, intArea.XRange.dx * 2.0!, ConstantSign.Minus, intBranchs(I)) Then
                MessageManager.Send(Me, New MessageEventArgs("No se encontraron Polos para la rama negativa"))
            End If
        Next

        ' Runs only after every branch has been traced.
        CalculateAf()
        intWasCalculated = True
    End Sub
    ''' <summary>
    ''' Scans a square of side DXmax centred on center, starting top-left, column by column left to
    ''' right and row by row downward. With Calchalf it stops at row NumberOfPoints \ 2, the centre
    ''' row, so only the upper half is scanned. Returns the phase grid and, as a side effect,
    ''' appends found points to the two candidate lists.
    ''' </summary>
    Private Function FindLdRinPlain_PhaseChange_Onion(ByVal center As ComplexUndefinied, ByVal DXmax As Single, ByVal DXMin As Single, ByVal NumberOfPoints As Single, Optional ByVal Calchalf As Boolean = True) As ComplexPolar(,)
        ' Example: DXmax 20 with 70 points gives a step of about 0.2857 on both axes.
        Dim dx As Single = DXmax / NumberOfPoints
        Dim dy As Single = DXmax / NumberOfPoints

        Dim CX As Single = center.Real - DXmax / 2.0!
        Dim CY As Single = center.Imaginary + DXmax / 2.0!


        'Para el DXMin
        Dim CX2 As Single = center.Real - DXMin / 2.0!
        Dim CY2 As Single = center.Imaginary + DXMin / 2.0!

        Dim faseAEsperar As FaseChangeCases
        Dim Acx As Single
        ' Cells never computed keep the default Modulo of 0, which the check below uses to
        ' recognise them.
        Dim PlainPC(NumberOfPoints, NumberOfPoints) As ComplexPolar

        Dim FaseNueva As Double
        Dim FaseAnterior As Single, dxf As Single, XX As Single
        Dim checkK As Integer
        If Calchalf = True Then
            checkK = NumberOfPoints \ 2
        Else
            checkK = NumberOfPoints


        End If

        For I As Integer = 0 To NumberOfPoints
            If blnStop = True Then Exit For
            XX = CX + I * dx
            For J As Integer = 0 To checkK
                Acx = CY - J * dy
                ' Once the scan reaches row CY2 while XX lies inside the inner window, the
                ' rest of this column is skipped.
                If Acx < CY2 And System.Math.Abs(XX - center.Real) < DXMin / 2.0! Then Exit For

                ' The phase of a point is the sum over both functions' singularities, normalised
                ' by Convert.
                FaseNueva = CalcPhase(intACalc.Singularities, XX, Acx) + CalcPhase(intBCalc.Singularities, XX, Acx)
                FaseNueva = Convert(FaseNueva)
                ' Modulo 2 only marks the cell as computed; the angle carries the result.
                PlainPC(I, J).Modulo = 2.0#
                PlainPC(I, J).Angulo = FaseNueva
                ' The first row and column have no upper or left neighbour to compare with, so
                ' they are stored but never tested.
                If I > 0 And J > 0 Then
                    ' A left neighbour inside the skipped inner window holds no phase, so no sign
                    ' change can be judged against it.
                    If PlainPC(I - 1, J).Modulo = 0 Then Continue For

                    If System.Math.Abs(FaseNueva) < AllowedError Then
                        faseAEsperar = FaseChangeCases.KMinus
                        intLRVectorMinus.Add(New ComplexUndefinied(XX, Acx))
                    ElseIf System.Math.Abs(FaseNueva) >= 180.0! - AllowedError And System.Math.Abs(FaseNueva) <= 180.0! + AllowedError Then
                        faseAEsperar = FaseChangeCases.KPlus
                        intLRVectorPlus.Add(New ComplexUndefinied(XX, Acx))
                    Else

                        ' A sign change from the cell above is checked first, then from the cell
                        ' to the left; the first match wins.
                        If System.Math.Sign(PlainPC(I, J - 1).Angulo) < System.Math.Sign(FaseNueva) Then
                            faseAEsperar = FaseChangeCases.TurnToKMinus
                        ElseIf System.Math.Sign(PlainPC(I, J - 1).Angulo) > System.Math.Sign(FaseNueva) Then
                            faseAEsperar = FaseChangeCases.TurnToKPlus
                        ElseIf System.Math.Sign(PlainPC(I - 1, J).Angulo) < System.Math.Sign(FaseNueva) Then
                            faseAEsperar = FaseChangeCases.TurnToKMinusHorizontal
                        ElseIf System.Math.Sign(PlainPC(I - 1, J).Angulo) > System.Math.Sign(FaseNueva) Then
                            faseAEsperar = FaseChangeCases.TurnToKPlusHorizontal
                        End If
                    End If
                    If faseAEsperar > 0 Then
                        ' Only cases with enum value above 3 are refined; the others just reset
                        ' below.
                        If faseAEsperar > 3 Then
                            ' The probe starts a third of a grid step away. When the sign flips,
                            ' the step reverses and shrinks threefold, stopping below 0.1.
                            ' Example: a step of 0.2857 gives a probe step of 0.0952, already
                            ' below 0.1, so the loop never runs and the grid point itself is
                            ' recorded.
                            dxf = -dx / 3
                            FaseAnterior = FaseNueva
                            Dim CurX As Single = XX
                            Dim CurY As Single = Acx

                            Do While System.Math.Abs(dxf) >= 0.1
                                ' Vertical turn cases move the probe along Y, the horizontal ones
                                ' along X.
                                Select Case faseAEsperar
                                    Case FaseChangeCases.TurnToKPlus
                                        CurY -= dxf
                                    Case FaseChangeCases.TurnToKMinus
                                        CurY -= dxf
                                    Case Else
                                        CurX += dxf
                                End Select

                                FaseNueva = CalcPhase(intACalc.Singularities, CurX, CurY) + CalcPhase(intBCalc.Singularities, CurX, CurY)
                                FaseNueva = Convert(FaseNueva)

                                If System.Math.Sign(FaseNueva) <> System.Math.Sign(FaseAnterior) Then
                                    dxf = -dxf / 3
                                    FaseAnterior = FaseNueva
                                End If
                                ' If the probe crosses below the real axis the search stops, and
                                ' that position is what gets recorded.
                                If CurY < 0 Then Exit Do
                            Loop

                            ' A final phase within 1 degree of zero counts as negative gain;
                            ' anything else is filed as positive gain.
                            If System.Math.Abs(FaseNueva) < 1.0# Then
                                AddPoint(New ComplexUndefinied(CurX, CurY), False)

                            Else
                                AddPoint(New ComplexUndefinied(CurX, CurY), True)
                            End If
                        End If
                        ' Cleared so a case chosen for this cell is not reused by the next one,
                        ' where no branch above may set it.
                        faseAEsperar = 0
                    End If
                End If

            Next

            ' Keeps the UI responsive between columns, which also lets blnStop be set during a
            ' scan.
            Application.DoEvents()
        Next

        Return (PlainPC)
    End Function
    ''' <summary>
    ''' Full, unskipped scan of the whole area (both halves), stored in PlanoComplejo; it also
    ''' appends to the candidate lists, which are not cleared here.
    ''' </summary>
    Public Function GetComplexPlain() As ComplexPolar(,)
        PlanoComplejo = FindLdRinPlain_PhaseChange_Onion(New ComplexUndefinied(intArea.XRange.Center, intArea.YRange.Center), intArea.XRange.dx * 2.0!, 0, intNumberOfPoints, False)
        GetComplexPlain = PlanoComplejo
    End Function
    Public Function FillComplexPlain() As ComplexUndefinied(,)
        FillComplexPlain = FillComplexPlain(New ComplexUndefinied(intArea.XRange.Center, intArea.YRange.Center), intArea.XRange.dx * 2.0!, intNumberOfPoints)
    End Function
    ''' <summary>
    ''' Evaluates Calc at every cell of the same top-left-origin grid as the phase scan, giving
    ''' (NumberOfPoints + 1) squared values.
    ''' </summary>
    Public Function FillComplexPlain(ByVal center As ComplexUndefinied, ByVal DXmax As Single, ByVal NumberOfPoints As Single) As ComplexUndefinied(,)
        Dim C(,) As ComplexUndefinied
        Dim dx As Single = DXmax / NumberOfPoints
        Dim dy As Single = dx
        Dim CX As Single = center.Real - DXmax / 2.0!
        Dim CY As Single = center.Imaginary + DXmax / 2.0!
        Dim CB As Single, CA As Single
        CB = center.Imaginary
        ReDim C(NumberOfPoints, NumberOfPoints)
        Dim Aux As Single
        For I As Integer = 0 To NumberOfPoints
            If blnStop = True Then Exit For
            Aux = CX + I * dx
            For J As Integer = 0 To NumberOfPoints
                CA = CY - J * dy
                C(I, J) = Calc(New ComplexUndefinied(Aux, CA))

            Next
            Application.DoEvents()

        Next
        FillComplexPlain = C
    End Function
    ''' <summary>
    ''' Creates one branch per pole count of A, then per pole count of B. A branch gets its Shared
    ''' starting point only when the singularity at that index is a pole.
    ''' </summary>
    Private Sub CreateBranchs()
        Dim I As Integer
        Dim J As Integer
        Do While I < intACalc.PoleCount
            Dim BRN As New Branch
            intBranchs.Add(BRN)
            If intACalc.Singularities(I).SingularitieType = SingType.Polo Then
                BRN.Add(intACalc.Singularities(I).Value, SingularityType.Shared)
            End If

            I = I + 1
        Loop
        Do While J < intBCalc.PoleCount
            Dim BRN As New Branch
            intBranchs.Add(BRN)
            If intBCalc.Singularities(J).SingularitieType = SingType.Polo Then
                BRN.Add(intBCalc.Singularities(J).Value, SingularityType.Shared)
            End If
            I = I + 1
            J = J + 1
        Loop
    End Sub


    Protected Overrides Function FindNextRoot(ByVal KValue As Single, ByVal KA As ComplexUndefinied, ByVal brn As CYSANEX.TopLevel.Laplace.Branch, ByVal sngsB() As CYSANEX.Math.Singularity, ByVal sngsA() As CYSANEX.Math.Singularity, ByVal intStep As Single) As Boolean

    End Function
    ''' <summary>
    ''' Greedy chaining: from the branch's latest point of the chosen sign, takes the nearest
    ''' remaining candidate, appends it and removes it from the list. Returns True once a taken
    ''' point lies on or outside the square of side DXmax around center. Returns False if the list
    ''' runs out first.
    ''' </summary>
    Public Overloads Function FindNextRoot(ByVal center As ComplexUndefinied, ByVal DXmax As Single, ByVal KPlus As ConstantSign, ByVal brn As Branch) As Boolean
        Dim C As ComplexUndefinied
        Dim CX As Single, CY As Single
        Dim LRV As List(Of ComplexUndefinied)
        CX = center.Real + DXmax / 2.0!
        CY = center.Imaginary + DXmax / 2.0!
        Dim CX2 As Single = center.Real - DXmax / 2.0!
        Dim CY2 As Single = center.Imaginary - DXmax / 2.0!
        Dim VecC() As ComplexUndefinied
        Dim CX0 As ComplexUndefinied
        Dim SigMinM As ComplexUndefinied
        Dim MinMod As Double

        If KPlus = ConstantSign.Plus Then
            LRV = intLRVectorPlus
        Else
            LRV = intLRVectorMinus
        End If
        Do While LRV.Count <> 0


            ' The array is rebuilt each round because the previous round removed a point.
            VecC = LRV.ToArray
            If KPlus = ConstantSign.Plus Then
                CX0 = brn(KPlus)(brn.KPlusCount - 1)
            Else
                CX0 = brn(KPlus)(brn.KMinusCount - 1)
            End If
            ' Strict less-than keeps the first of equally near points. Example: from (0,0),
            ' candidates (1,0) then (0,0.5) give (0,0.5) with distance 0.5.
            For I As Integer = 0 To UBound(VecC)
                C = VecC(I) - CX0
                If I = 0 Then
                    SigMinM = VecC(I)
                    MinMod = C.Module
                ElseIf C.Module < MinMod Then
                    SigMinM = VecC(I)
                    MinMod = C.Module

                End If

            Next
            If KPlus = ConstantSign.Plus Then
                brn.Add(SigMinM, SingularityType.KPlus)
            Else
                brn.Add(SigMinM, SingularityType.KMinus)
            End If
            LRV.Remove(SigMinM)


            ' The window test uses the same bounds computed above, so with CalcRootLocus's
            ' argument it matches the first scan pass.
            If (SigMinM.Real >= CX Or SigMinM.Real <= CX2) Or (SigMinM.Imaginary <= CY2 Or SigMinM.Imaginary >= CY) Then
                FindNextRoot = True
                Return FindNextRoot
            End If


        Loop


    End Function

    ''' <summary>
    ''' Copies only the function objects, deep-cloned; branches, candidate lists and the phase grid
    ''' are not carried over to the new instance.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Clon As New RootLocus2
        If Not intACalc Is Nothing Then Clon.intACalc = intACalc.DeepClone
        If Not intBCalc Is Nothing Then Clon.intBCalc = intBCalc.DeepClone

        If Not intAf Is Nothing Then
            If TypeOf intAf Is LaplaceFunction Then
                Clon.intAf = CType(intAf, LaplaceFunction).DeepClone
            Else
                ' A non-LaplaceFunction Af halts under a debugger and leaves the clone's Af unset.
                Debugger.Break()
            End If
        End If
        Clone = Clon
    End Function

End Class
