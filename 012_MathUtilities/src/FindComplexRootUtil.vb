Option Strict On
Option Explicit On


Imports CYSANEX.Math

Imports garviTor

''' <summary>
''' Brackets complex roots by widening a range, then refines them with Newton–Raphson steps that
''' fall back to bisection.
''' </summary>
Public Class FindComplexRootUtil
#Region "Declarations"
    ''' <summary>
    ''' Each widening step moves one endpoint outward by 1.6 times the current span. Example: X1
    ''' = 0, X2 = 1 with the smaller modulus at X1 gives X1 = -1.6.
    ''' </summary>
    Private Const Factor As Single = 1.6

    Public Event RootFound(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event RangeChange(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Const Ntry As Integer = 50

    Private ErrorType As TypeOfError
    Private NroIterations As Integer = Ntry
    Private intIterations As Integer

    Private intAccuracy As Single = 0.005
    Private intDefaultArea As Areaf
    Private intRootValue As ComplexUndefinied
    Private intRootFound As Boolean

    Private ARanges As New List(Of Areaf)

    Private intBracketIterations As Integer
    Private intBracketSteps As Integer
#End Region
#Region "Public Interface"

    ''' <summary>
    ''' ToArray returns a new array, so callers cannot change the stored list.
    ''' </summary>
    Public ReadOnly Property KnownAreas() As Areaf()
        Get
            Return ARanges.ToArray()
        End Get
    End Property

    Public Function FRNewtonRaphsonSafe(ByVal Area As Areaf, ByVal Calc As OperDelegateUU, ByVal Derivade As OperDelegateDependentUAcc) As ComplexUndefinied
        Dim dx, dxold As ComplexUndefinied
        Dim frl, fnh, fl, fh As ComplexUndefinied
        Dim xl, xh As ComplexUndefinied
        Dim dfrtn, f As ComplexUndefinied
        Dim piv As Boolean

        intIterations = 0
        intRootFound = False

        frl = New ComplexUndefinied(Area.XMin, Area.YMin)
        fnh = New ComplexUndefinied(Area.XMax, Area.YMax)

        'Call Function(x1)
        fl = Calc(frl)
        'Call Function(x2)
        fh = Calc(fnh)

        ' The corners (XMin, YMin) and (XMax, YMax) are the endpoints. Values on the same side
        ' of zero mean no sign change between them.
        piv = ((RealSign(fl) > 0.0) AndAlso (RealSign(fh) > 0.0)) Or ((RealSign(fl) < 0.0) AndAlso (RealSign(fh) < 0.0))

        If piv Then
            MessageManager.Send(Me, New MessageEventArgs("Jumped out of brackets in rtnewt", MessageEventArgs.EMessageType.Warning))
            Exit Function
        End If

        If fl.Module = 0.0 Then Return frl
        If fh.Module = 0.0 Then Return fnh

        ' xl always holds the endpoint with a negative value, so the bracket updates below keep
        ' the sign change inside it.
        If (RealSign(fl) < 0.0) Then
            xl = frl
            xh = fnh
        Else
            xh = frl
            xl = fnh
        End If

        Me.intRootValue = New ComplexUndefinied(0.5, 0.0) * (frl + fnh)

        ' The first step-size test compares against the whole span.
        dxold = fnh - frl
        dx = dxold

        ' Set up the values for the loop
        dfrtn = Derivade(Me.intRootValue, Calc, Me.intAccuracy)
        f = Calc(intRootValue)

        For intIterations = 1 To Me.NroIterations
            'DO ROOT FINDING
            'Keep the root bracketed by bisection if the bisection step
            'evalutes function so its faster
            piv = RealSign(((Me.intRootValue - xh) * dfrtn - f) * ((Me.intRootValue - xl) * dfrtn - f)) > 0.0
            ' Also bisect when the Newton step would exceed half the previous step, since |2f|
            ' > |dxold * df| means |f / df| > |dxold| / 2.
            piv = piv Or ((2.0 * f).Module > (dxold * dfrtn).Module)

            If piv Then
                dxold = dx
                dx = New ComplexUndefinied(0.5, 0.0) * (xh - xl)
                Me.intRootValue = xl + dx

                ' The midpoint equals xl only when the bracket can no longer shrink in this
                ' precision.
                If xl = Me.intRootValue Then
                    FRNewtonRaphsonSafe = Me.intRootValue
                    Me.intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function    'change in root is negligable
                End If
            Else
                ' A zero derivative leaves f / dfrtn undefined, so the search stops.
                If dfrtn.Module = 0.0 Then
                    MessageManager.Send(Me, New MessageEventArgs("A point have 0 as derivade" & vbCr & _
                    "The tangent line go to infinite" & vbCr & _
                    "Change the limits and try again", MessageEventArgs.EMessageType.Information))
                    Exit Function
                End If

                'Newton Step to fast.
                dxold = dx
                dx = f / dfrtn
                Dim pir As ComplexUndefinied
                pir = Me.intRootValue
                Me.intRootValue = Me.intRootValue - dx
                ' The Newton step was too small to change the estimate.
                If pir = Me.intRootValue Then
                    FRNewtonRaphsonSafe = Me.intRootValue
                    Me.intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function    'change in root is negligable
                End If
            End If

            ' Found Root
            If dx.Module() < Me.intAccuracy Then
                FRNewtonRaphsonSafe = Me.intRootValue
                Me.intRootFound = True
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If

            dfrtn = Derivade(Me.intRootValue, Calc, Me.intAccuracy)
            f = Calc(intRootValue)

            ' Maintain the bracket
            If (RealSign(f) < 0.0) Then xl = Me.intRootValue Else xh = Me.intRootValue

        Next intIterations

        MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", MessageEventArgs.EMessageType.Warning))

    End Function

    ''' <summary>
    ''' Widens X1..X2 up to Ntry times until the values change sign. The bracket found is added
    ''' to KnownAreas.
    ''' </summary>
    Public Function BrackedOut(ByVal X1 As ComplexUndefinied, ByVal X2 As ComplexUndefinied, _
                                ByVal Calc As OperDelegateUU) As Boolean

        ' Equal endpoints have zero span, so widening could never move them.
        If X1 = X2 Then
            MessageManager.Send(Me, New MessageEventArgs("Bad Initial Range, Correct and try Again", MessageEventArgs.EMessageType.Fatal))
            Return False
        End If

        Dim V1 As ComplexUndefinied
        Dim V2 As ComplexUndefinied
        Dim Vct As ComplexUndefinied

        V1 = Calc(X1)
        V2 = Calc(X2)

        Dim j As Integer

        For j = 1 To Ntry
            Vct = V1 * V2
            If RealSign(Vct) < 0.0 Then
                ARanges.Add(New Areaf(New RangeF(CType(X1.Real, Single), CType(X2.Real, Single)), _
                            New RangeF(CType(X1.Imaginary, Single), CType(X2.Imaginary, Single))))
                Return True
            End If

            ' Only the endpoint with the smaller modulus moves, so each try costs one
            ' evaluation.
            If V1.Module < V2.Module Then
                X1 += Factor * (X1 - X2)
                V1 = Calc(X1)
            Else
                X2 += Factor * (X2 - X1)
                V2 = Calc(X2)
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The side of zero a value stands on, read from its real part, so a real value keeps its own
    ''' sign (its angle, 0 or π, never reads below zero).
    ''' </summary>
    Private Shared Function RealSign(ByVal Z As ComplexUndefinied) As Double
        Return System.Math.Sign(Z.Real)
    End Function
#End Region
End Class
