Imports System.ComponentModel
Imports garviTor
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Graphics
Imports CYSANEX.Math
Imports System.Math
Imports System.Windows.Forms

Partial Public Class FindRootUtil
    Implements IIconnable

    '"Utility Class for find root of function and ranges of function"

#Region "Constants"
    Const Factor As Single = 1.6
    ''' <summary>
    ''' Caps the passes of every method and gives the default bracket step count and interval
    ''' cap.
    ''' </summary>
    Const Ntry As Integer = 50
#End Region

#Region "Members Variables"
    Private ErrorType As TypeOfError
    Private NroIterations As Integer = Ntry


    ''' <summary>
    ''' Every method reuses this as its For counter, so Iterations reports the last pass. When a
    ''' loop of 1 To 50 runs out, VB leaves the counter at 51, and bisection's 0 To 50 also ends
    ''' at 51.
    ''' </summary>
    Private intIterations As Integer
    Private intEnableAnimation As Boolean
    Private intEnableStepping As Boolean
    Private StepGo As Boolean
    Private intAccuracy As Single = 0.005
    Private intDefaultRange As RangeF
    Private intRootValue As Single
    ''' <summary>
    ''' Every FR method returns 0 when it fails, because the Function result is never assigned
    ''' on those paths. Since 0 can also be a real root, callers must test RootFounded.
    ''' </summary>
    Private intRootFound As Boolean
    Private intIcon As Icon
    Private ARanges As RangeF()


    Private intBracketIterations As Integer
    Private intBracketSteps As Integer
#End Region

#Region "Events"
    Public Event RootFound As RootFoundEventHandler
    Public Event RangeChange As RangeChangeEventHandler
#End Region

#Region "Delegates Variables"
    ''' <summary>
    ''' These delegate fields are called directly whenever EnableAnimation is True.
    ''' </summary>
    Public DrawPointMethod As DrawPoint
    Public DrawLineMethod As DrawLine
    Public DrawTangentMethod As DrawTangent
#End Region

#Region "Methods"
    Public Sub New()
        ErrorType = TypeOfError.Relative
        intEnableAnimation = False
        StepGo = False
        intEnableStepping = False
        intDefaultRange.Min = -10
        intDefaultRange.Max = 10
        intRootValue = 0
        intRootFound = False
        ' Icon(Type, String) loads FRFalseP.ico as a manifest resource scoped to this type's
        ' namespace, so the file must stay embedded under that name.
        intIcon = New Icon(Me.GetType, "FRFalseP.ico")
        intBracketIterations = Ntry
        intBracketSteps = Ntry
    End Sub
#End Region

#Region "Class Properties"

    ''' <summary>
    ''' Enable automatic Animation procedure of calculation
    ''' It need all Draw Metods to be implenented
    ''' <seealso cref="DrawPoint"/>
    ''' <seealso cref="DrawLine"/>
    ''' <seealso cref="DrawTangent"/>
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks>If one of Draw Methos is null, set to False when set to True</remarks>
    <Browsable(False)> _
    Public Property EnableAnimation() As Boolean
        Get
            Return intEnableAnimation
        End Get
        Set(ByVal Value As Boolean)
            'When set to True it verify that all Delegates are with Methods
            If Value Then
                If Not DrawPointMethod Is Nothing Then
                    If Not DrawLineMethod Is Nothing Then
                        If Not DrawTangentMethod Is Nothing Then
                            intEnableAnimation = Value
                            Return
                        End If
                    End If
                End If
            End If
            'If one or all are null, it will be set to false and wait
            'for connect the Delegate Method with the actually Method
            ' in the Form
            intEnableAnimation = False
        End Set
    End Property
    <Browsable(False)> _
    Public Property EnableStepping() As Boolean
        Get
            Return intEnableStepping
        End Get
        Set(ByVal Value As Boolean)
            intEnableStepping = Value
        End Set
    End Property
    <Category("Value"), _
    Description("Nivel de exactitud utilizado para el cálculo de la raíz")> _
    Public Property Accuracy() As Single
        Get
            Return intAccuracy
        End Get
        Set(ByVal Value As Single)
            ' Zero or negative values are ignored without a message, and the previous accuracy
            ' stays.
            If Value > 0 Then
                intAccuracy = Value
            End If
        End Set
    End Property
    <Category("Value"), _
    Description("Número de iteraciones realizadas para obtener el valor deseado de la raíz")> _
    Public ReadOnly Property Iterations() As Integer
        Get
            Return intIterations
        End Get

    End Property
    <Category("Value"), _
    Description("Valor encontrado de la Raíz")> _
    Public ReadOnly Property RootValue() As Single
        Get
            Return intRootValue
        End Get

    End Property
    <Category("Value"), _
    Description("Es True si la raíz fue encontrada en el ")> _
    Public ReadOnly Property RootFounded() As Boolean
        Get
            Return intRootFound
        End Get
    End Property
    <Category("Value"), _
    Description("Límites entre los cuales se buscará laraíz de la función especificada")> _
    Public Property Range() As RangeF
        Get
            Return intDefaultRange
        End Get
        Set(ByVal Value As RangeF)
            ' Range raises RangeChange once, while setting Min and Max separately raises it
            ' twice. Neither checks that Min is below Max.
            intDefaultRange = Value
            RaiseEvent RangeChange(Me, New EventArgs)
        End Set
    End Property

    <Category("Ranges"), _
     Description("Intervalos conocidos donde al menos hay una raíz")> _
    Public ReadOnly Property KnownRanges() As RangeF()
        Get
            Return ARanges
        End Get
    End Property

    <Category("Ranges"), _
     Description("Número de intervalos conocidos donde al menos hay una raíz")> _
    Public ReadOnly Property KnownRangesCount() As Integer
        Get
            If ARanges Is Nothing Then
                Return 0
            Else
                ' Nothing is stored until BrackedIn finds an interval, hence 0 while ARanges
                ' is Nothing.
                Return ARanges.GetUpperBound(0) + 1
            End If
        End Get
    End Property
    <Category("Ranges"), _
    Description("Máximo numero de iteraciones permitidas en la búsqueda de intervalos con raices")> _
    Public Property BracketIterations() As Integer
        Get
            Return intBracketIterations
        End Get
        Set(ByVal Value As Integer)
            ' Non-positive values keep the previous count and only send a warning.
            If Value > 0 Then
                intBracketIterations = Value
            Else
                MessageManager.Send(Me, New MessageEventArgs("Bracket Iteration number must be greater than 0", _
                                         MessageEventArgs.EMessageType.etWarning))

            End If
        End Set
    End Property


    <Category("Ranges"), _
       Description("Número de intervalos con raíces a buscar")> _
    Public Property BracketsNumber() As Integer
        Get
            Return intBracketSteps
        End Get
        Set(ByVal Value As Integer)
            ' The new count must be positive and below Range.dx; the constructor's default of
            ' Ntry bypasses this check. Rejected values keep the previous count.
            If Value < Me.Range.dx AndAlso Value > 0 Then
                intBracketSteps = Value
            Else
                MessageManager.Send(Me, New MessageEventArgs("Bracket Step must be lower than finding Range", _
                                        MessageEventArgs.EMessageType.etWarning))
            End If
        End Set
    End Property

    <Category("Ranges"), _
       Description("Paso utilizado en la determinación de los intervalos que contienen raices")> _
    Public ReadOnly Property BracketStep() As Single
        Get
            ' Never divides by zero, because intBracketSteps only takes positive values.
            ' Example: Range.dx = 20 with 50 steps gives 0.4.
            Return (intDefaultRange.dx) / (intBracketSteps)
        End Get
    End Property

    <Browsable(False)> _
    Public Property Min() As Single
        Get
            Return intDefaultRange.Min
        End Get
        Set(ByVal Value As Single)
            intDefaultRange.Min = Value
            RaiseEvent RangeChange(Me, New EventArgs)
        End Set
    End Property

    <Browsable(False)> _
    Public Property Max() As Single
        Get
            Return intDefaultRange.Max
        End Get
        Set(ByVal Value As Single)
            intDefaultRange.Max = Value
            RaiseEvent RangeChange(Me, New EventArgs)
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon Implements garviTor.IIconnable.Icon
        Get
            Return intIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            If Value IsNot Nothing Then
                intIcon = Value
            End If
        End Set
    End Property

    Public Sub NextStep()
        'Force the next step when stepping time
        StepGo = True
    End Sub

    ''' <summary>
    ''' Busy loop on the calling thread. DoEvents keeps the form responsive so an event handler
    ''' can call NextStep or turn EnableStepping off. Each NextStep releases exactly one wait; a
    ''' NextStep made while stepping is off is held and releases the next wait at once.
    ''' </summary>
    Private Sub WaitStepping()
        'Wait until StepGo is True
        Do While intEnableStepping
            If StepGo Then
                StepGo = False
                Return
            End If
            Application.DoEvents()
        Loop
    End Sub


#End Region

#Region "False Position Method"

    ''' <summary>
    ''' Overloads without X1 and X2 use the current Range as the bracket.
    ''' </summary>
    Public Function FRFalsePosition(ByVal Calc As OperSingleDelegate) As Single
        'False Position Method over Function
        'Default Values
        Return FRFalsePosition(intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function
    Public Function FRFalsePosition(ByVal g As Graphics, ByVal Calc As OperSingleDelegate) As Single
        'False Position Method over Function
        'Default Values
        Return FRFalsePosition(g, intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function
    ''' <summary>
    ''' False position needs a sign change between X1 and X2 and keeps one at every pass.
    ''' </summary>
    Public Function FRFalsePosition(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'False Position Method over Function
        'Like FRBisection Method
        'but it calc root value approximal to zero as it asume it like a recta
        'it call feval (function point assigt to Calc) twice for iteration
        Dim Dx, Del, Yms, Yps, f, pts, Xm, Xp As Single

        intRootFound = False
        Yms = Calc(X1)
        Yps = Calc(X2)
        ' Precondition: f(X1) and f(X2) must not share a sign; a zero product is accepted.
        If Yms * Yps > 0 Then
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection in rtbis",
                                MessageEventArgs.EMessageType.etError))
        Else
            ' Orient the bracket so that Xm, Yms is the negative side and Xp, Yps the other;
            ' the update below relies on that.
            If Yms < 0 Then
                Xm = X1
                Xp = X2
            Else
                Xm = X2
                Xp = X1
                pts = Yms
                Yms = Yps
                Yps = pts
            End If
            Dx = Xp - Xm

            For intIterations = 1 To NroIterations

                ' Where the chord through both ends crosses zero. Example: Xm = 0, Yms = -1,
                ' Xp = 2, Yps = 3 give 0 + 2*(-1)/(-4) = 0.5.
                intRootValue = Xm + Dx * Yms / (Yms - Yps)
                f = Calc(intRootValue)
                ' Replace the end that has the same sign as f, so the bracket keeps its sign
                ' change. Del is how far that end moved, not the bracket width.
                If f < 0 Then
                    Del = Xm - intRootValue
                    Xm = intRootValue
                    Yms = f
                Else
                    Del = Xp - intRootValue
                    Xp = intRootValue
                    Yps = f
                End If
                Dx = Xp - Xm
                If Abs(Del) < intAccuracy Or f = 0 Then

                    FRFalsePosition = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
            Next
            ' Reached after NroIterations passes without convergence. It reuses the bracketing
            ' text, and RootFounded stays False.
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection in rtbis",
                                 MessageEventArgs.EMessageType.etError))
        End If


    End Function
    Public Function FRFalsePosition(ByVal g As Graphics, _
                                    ByVal X1 As Single, _
                                    ByVal X2 As Single, _
                                    ByVal Calc As OperSingleDelegate) As Single
        'False Position Method over Function
        'Like FRBisection Method
        'but it calc root value approximal to zero as it asume it like a recta
        'it call feval (function point assigt to Calc) twice for iteration
        Dim Dx, Del, Yms, Yps, f, pts, Xm, Xp As Single

        intRootFound = False
        Yms = Calc(X1)
        Yps = Calc(X2)
        If Yms * Yps > 0 Then
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection in rtbis", _
                                 MessageEventArgs.EMessageType.etError))
        Else
            If Yms < 0 Then
                Xm = X1
                Xp = X2
            Else
                Xm = X2
                Xp = X1
                pts = Yms
                Yms = Yps
                Yps = pts
            End If
            Dx = Xp - Xm
            If intEnableAnimation Then
                DrawPointMethod(g, Xm, Yms, intIterations, Color.Green)
            End If

            For intIterations = 1 To NroIterations
                ' In stepping mode each pass waits here for NextStep.
                WaitStepping()
                intRootValue = Xm + Dx * Yms / (Yms - Yps)
                f = Calc(intRootValue)

                If f < 0 Then
                    If intEnableAnimation Then
                        DrawPointMethod(g, Xm, Yms, intIterations, Color.GreenYellow)
                        DrawPointMethod(g, Xp, Yps, "", Color.Red)
                        DrawLineMethod(g, Xm, Xp, Yms, Yps)
                    End If

                    Del = Xm - intRootValue
                    Xm = intRootValue
                    Yms = f
                Else
                    If intEnableAnimation Then
                        DrawPointMethod(g, Xm, Yms, intIterations, Color.Green)
                        DrawPointMethod(g, Xp, Yps, intIterations, Color.Green)
                        DrawLineMethod(g, Xp, Xm, Yps, Yms)
                    End If
                    Del = Xp - intRootValue
                    Xp = intRootValue
                    Yps = f
                End If
                Dx = Xp - Xm
                If Abs(Del) < intAccuracy Or f = 0 Then

                    FRFalsePosition = intRootValue
                    intRootFound = True
                    If intEnableAnimation Then
                        DrawPointMethod(g, intRootValue, f, intIterations, Color.Blue)
                    End If
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function

                End If
            Next
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection in rtbis", _
                                MessageEventArgs.EMessageType.etError))
        End If

    End Function

#End Region

#Region "Secant Method"

    Public Function FRSecant(ByVal Calc As OperSingleDelegate) As Single
        'Secant Method over Function
        'Default Values
        Return FRSecant(intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function
    Public Function FRSecant(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'Secant Method over Function
        'Like FRSecant Method
        'but it calc root value approximal to zero as it asume it like a recta
        'it call feval (function point assigt to Calc) twice for iteration
        Dim Dx, fts, f1, F2 As Single
        Dim Xr As Single
        intRootFound = False
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        ' The end with the smaller Abs(f) becomes the current estimate and the other one the
        ' previous point. Equal magnitudes are refused and return 0. No bracket is required.
        If Abs(F2) < Abs(f1) Then
            intRootValue = X2
            Xr = X1
            fts = F2
            F2 = f1
            f1 = fts
        ElseIf Abs(F2) > Abs(f1) Then
            intRootValue = X1
            Xr = X2
        Else
            MessageManager.Send(Me, New MessageEventArgs("Secant was to the infinite" & vbCr & _
                "Change the limits and try again", MessageEventArgs.EMessageType.etError))
            Exit Function
        End If
        For intIterations = 1 To NroIterations
            WaitStepping()

            ' Equal values would divide by zero below. RootFound is raised here with
            ' RootFounded still False, so handlers must read RootFounded.
            If f1 = F2 Then

                MessageManager.Send(Me, New MessageEventArgs("Secant was to the infinite" & vbCr & _
                    "Change the limits and try again", MessageEventArgs.EMessageType.etError))

                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If

            Dx = (Xr - intRootValue) * f1 / (f1 - F2)
            ' Shift the current point into the previous slot before moving, so each pass calls
            ' Calc only once.
            Xr = intRootValue
            F2 = f1
            intRootValue = intRootValue + Dx
            f1 = Calc.Invoke(intRootValue)

            ' Stops on a step smaller than Accuracy or an exact zero; the estimate is not held
            ' inside [X1, X2].
            If Abs(Dx) < intAccuracy Or f1 = 0 Then

                FRSecant = intRootValue
                intRootFound = True
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If

        Next
        MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                         MessageEventArgs.EMessageType.etError))

    End Function
    Public Function FRSecant(ByVal g As Graphics, ByVal Calc As OperSingleDelegate) As Single
        'Secant Method over Function
        'Default Values
        Return FRSecant(g, intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function
    Public Function FRSecant(ByVal g As Graphics, ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'Secant Method over Function
        'Like FRFalsePosition Method
        'but it calc root value approximal to zero as it asume it like a recta
        'it call feval (function point assigt to Calc) twice for iteration
        Dim Dx, fts, f1, F2 As Single
        Dim Xr As Single
        intRootFound = False
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        If Abs(F2) < Abs(f1) Then
            intRootValue = X2
            Xr = X1
            fts = F2
            F2 = f1
            f1 = fts
        ElseIf Abs(F2) > Abs(f1) Then
            intRootValue = X1
            Xr = X2
        Else
            MessageManager.Send(Me, New MessageEventArgs("Secant was to the infinite" & vbCr & _
                    "Change the limits and try again", MessageEventArgs.EMessageType.etError))

            Exit Function
        End If
        For intIterations = 1 To NroIterations
            WaitStepping()
            If intEnableAnimation Then
                DrawPointMethod(g, intRootValue, f1, intIterations, Color.GreenYellow)
                DrawPointMethod(g, Xr, F2, "", Color.Blue)
                DrawLineMethod(g, intRootValue, Xr, f1, F2)
            End If

            If f1 = F2 Then

                ' The graphic overload shows a modal message box here instead of sending
                ' through MessageManager, and raises no event.
                MsgBox("Secant go to infinite", MsgBoxStyle.Critical, "Error")
                Exit Function
            End If
            Dx = (Xr - intRootValue) * f1 / (f1 - F2)
            Xr = intRootValue
            F2 = f1
            intRootValue = intRootValue + Dx
            f1 = Calc.Invoke(intRootValue)

            If Abs(Dx) < intAccuracy Or f1 = 0 Then

                FRSecant = intRootValue
                intRootFound = True
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If

        Next
        MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                   MessageEventArgs.EMessageType.etError))

    End Function

#End Region

#Region "NewtonRaphson Method"

    Public Function FRNewtonRaphson(ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Method over Function
        'Default Values
        Return FRNewtonRaphson(intDefaultRange.Min, intDefaultRange.Max, Calc, Derivade)
    End Function
    Public Function FRNewtonRaphson(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Method over Function
        'this is one of future methods to develop. Not used in class now
        'it is one of the most powerfull but it require calculate derivade.
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it only need call Calc and Derivade once for iteration
        Dim Dx, f, df As Single
        intRootFound = False
        ' Starts from the midpoint; X1 and X2 only bound the search and their function values
        ' are never computed.
        intRootValue = 0.5 * (X1 + X2)
        For intIterations = 1 To NroIterations
            'Derivade always use accuracy unless you 
            'implement a method with your own style
            df = Derivade.Invoke(intRootValue, intAccuracy)
            ' Abort before the division below; no RootFound is raised and 0 is returned.
            If df = 0 Then
                MessageManager.Send(Me, New MessageEventArgs("A point have 0 as derivade" & vbCr & _
                    "The tangent line go to infinite" & vbCr & "Change the limits and try again", _
                    MessageEventArgs.EMessageType.etWarning))
                'Because mathematical methods
                Exit Function
            End If
            WaitStepping()

            f = Calc.Invoke(intRootValue)
            Dx = f / df
            intRootValue = intRootValue - Dx
            ' Negative when the new estimate lies outside the interval, in either order of X1
            ' and X2. Example: X1 = 0, X2 = 2 and estimate 3 give (0 - 3)*(3 - 2) = -3.
            If (X1 - intRootValue) * (intRootValue - X2) < 0 Then
                MessageManager.Send(Me, New MessageEventArgs("Jumped out of brackets in rtnewt", _
                    MessageEventArgs.EMessageType.etWarning))
                'Because mathematical methods
                Exit Function
            End If
            ' Convergence is judged only by step size, so an estimate that lands exactly on
            ' the root still needs one more pass with Dx = 0.
            If Abs(Dx) < intAccuracy Then
                intRootFound = True
                FRNewtonRaphson = intRootValue
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If
        Next
        MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                                                    MessageEventArgs.EMessageType.etWarning))

    End Function

    Public Function FRNewtonRaphson(ByVal g As Graphics, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Method over Function
        'Default Values
        Return FRNewtonRaphson(g, intDefaultRange.Min, intDefaultRange.Max, Calc, Derivade)
    End Function
    Public Function FRNewtonRaphson(ByVal g As Graphics, ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Method over Function
        'this is one of future methods to develop. Not used in class now
        'it is one of the most powerfull but it require calculate derivade.
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it only need call Calc and Derivade once for iteration

        Dim Dx, f, df As Single
        intRootFound = False
        intRootValue = 0.5 * (X1 + X2)
        For intIterations = 1 To NroIterations

            'Derivade always use accuracy unless you 
            'implement a method with your own style
            df = Derivade.Invoke(intRootValue, intAccuracy)

            If df = 0 Then
                MessageManager.Send(Me, New MessageEventArgs("A point have 0 as derivade" & vbCr & _
                    "The tangent line go to infinite" & vbCr & "Change the limits and try again", _
                    MessageEventArgs.EMessageType.etWarning))


                'Because mathematical methods
                Exit Function
            End If
            WaitStepping()

            f = Calc.Invoke(intRootValue)
            If intEnableAnimation Then
                ' Pend receives the slope df.
                DrawTangentMethod(g, intRootValue, f, df, False)
                DrawPointMethod(g, intRootValue, f, intIterations, Color.GreenYellow)
            End If
            Dx = f / df
            intRootValue = intRootValue - Dx
            If (X1 - intRootValue) * (intRootValue - X2) < 0 Then
                MessageManager.Send(Me, New MessageEventArgs("Jumped out of brackets in rtnewt", _
                    MessageEventArgs.EMessageType.etWarning))

                'Because mathematical methods
                Exit Function
            End If
            If Abs(Dx) < intAccuracy Then
                intRootFound = True
                FRNewtonRaphson = intRootValue
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If
        Next
        MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
             MessageEventArgs.EMessageType.etWarning))

    End Function


#End Region

#Region "Safe NewtonRaphson Method"

    Public Function FRNewtonRaphsonSafe(ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Safe Method over Function
        'Default Values
        Return FRNewtonRaphsonSafe(intDefaultRange.Min, intDefaultRange.Max, Calc, Derivade)
    End Function
    Public Function FRNewtonRaphsonSafe(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Safe Method over Function
        'this is one of the most used methods because it is a combination of bisect
        'and Newton Raphson but it doesn't use derivade in differents cases
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it 

        Dim FinalRange As Single
        Dim Xtmp As Single
        Dim Dxold, Dx, Df, fh, fl, f As Single
        Dim Xh, Xl As Single
        intIterations = 0
        intRootFound = False
        fl = Calc.Invoke(X1)
        fh = Calc.Invoke(X2)
        ' Only strictly equal signs are refused; an exact zero at either end passes and is
        ' returned below.
        If (fl > 0 And fh > 0) Or (fl < 0 And fh < 0) Then
            MessageManager.Send(Me, New MessageEventArgs("Jumped out of brackets in rtnewt", _
                 MessageEventArgs.EMessageType.etWarning))
            'Because mathematical methods
            Exit Function
        End If

        ' This overload returns the endpoint without setting RootFounded or raising RootFound,
        ' and leaves RootValue unchanged; the graphic overload sets RootFounded and raises
        ' RootFound.
        If fl = 0 Then
            FinalRange = X1
        ElseIf fh = 0 Then
            FinalRange = X2
        Else
            ' Orient so that Calc(Xl) < 0 < Calc(Xh); the bisection step and the update at the
            ' end of the loop keep that.
            If fl < 0 Then
                Xl = X1
                Xh = X2
            Else
                Xh = X1
                Xl = X2
            End If
            intRootValue = 0.5 * (X1 + X2)
            Dxold = Abs(X2 - X1)
            Dx = Dxold
            Df = Derivade.Invoke(intRootValue, intAccuracy)
            f = Calc.Invoke(intRootValue)
            For intIterations = 1 To NroIterations
                ' Bisect instead of taking the Newton step when the Newton target intRootValue
                ' - f/Df would land outside [Xl, Xh] (both bracket products then share a
                ' sign). Also bisect when that step would be more than half the step before
                ' last, that is Abs(2*f) > Abs(Dxold*Df).
                If (((intRootValue - Xh) * Df - f) * ((intRootValue - Xl) * Df - f) > 0 _
                    Or (Abs(2 * f) > Abs(Dxold * Df))) Then 'Bisect if Newton out of range,
                    Dxold = Dx                              '
                    Dx = 0.5 * (Xh - Xl)
                    intRootValue = Xl + Dx
                    'or not decreasing fast enough

                    If Xl = intRootValue Then     'Change in root is negligible.
                        FinalRange = intRootValue
                        intRootFound = True
                        RaiseEvent RootFound(Me, New EventArgs)
                        Return FinalRange
                    End If
                Else
                    'Newton step acceptable. Take it
                    If Df = 0 Then
                        MessageManager.Send(Me, New MessageEventArgs("A point have 0 as derivade" & vbCr & _
                    "The tangent line go to infinite" & vbCr & "Change the limits and try again", _
                    MessageEventArgs.EMessageType.etInformation))


                        'Because mathematical methods
                        Exit Function
                    End If
                    Dxold = Dx
                    Dx = f / Df
                    Xtmp = intRootValue
                    intRootValue = intRootValue - Dx
                    ' The Newton step was too small to change the Single value.
                    If Xtmp = intRootValue Then
                        FinalRange = intRootValue
                        intRootFound = True
                        RaiseEvent RootFound(Me, New EventArgs)
                        Return FinalRange
                    End If
                End If
                If Abs(Dx) < intAccuracy Then
                    FinalRange = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Return FinalRange
                End If
                ' Fresh values at the new estimate are needed here because the bracket update
                ' uses f.
                Df = Derivade.Invoke(intRootValue, intAccuracy)
                f = Calc.Invoke(intRootValue)
                ' f = 0 moves Xh, which still keeps Calc(Xl) < 0.
                If f < 0 Then
                    Xl = intRootValue
                Else
                    Xh = intRootValue
                End If
            Next
            ' Exit Function returns 0 here, since FinalRange is not returned on this path.
            MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                                MessageEventArgs.EMessageType.etWarning))
            Exit Function

        End If

        ' Reached only for an exact zero at X1 or X2.
        Return FinalRange

    End Function

    Public Function FRNewtonRaphsonSafe(ByVal g As Graphics, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Method over Function
        'Default Values
        Return FRNewtonRaphsonSafe(g, intDefaultRange.Min, intDefaultRange.Max, Calc, Derivade)
    End Function

    Public Function FRNewtonRaphsonSafe(ByVal g As Graphics, ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate, ByVal Derivade As OperBinDelegate) As Single
        'Newton Raphson Safe Method over Function
        'this is one of the most used methods because it is a combination of bisect
        'and Newton Raphson but it doesn't use derivade in differents cases
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it 

        Dim FinalRange As Single
        Dim Dxold, Dx, Xtmp, Df, Yh, Yl, f As Single
        Dim Xh, Xl As Single
        intIterations = 0
        intRootFound = False
        Yl = Calc.Invoke(X1)
        Yh = Calc.Invoke(X2)
        If (Yl > 0) And (Yh > 0) Or (Yl < 0) And (Yh < 0) Then
            MessageManager.Send(Me, New MessageEventArgs("Jumped out of brackets in rtnewt", _
                 MessageEventArgs.EMessageType.etWarning))
            'Because mathematical methods
            Exit Function
        End If
        If Yl = 0 Then
            FinalRange = X1
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        ElseIf Yh = 0 Then
            FinalRange = X2
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        Else

            If Yl < 0 Then
                Xl = X1
                Xh = X2
            Else
                Xh = X1
                Xl = X2
            End If
            intRootValue = 0.5 * (X1 + X2)
            Dxold = Abs(X2 - X1)
            Dx = Dxold
            Df = Derivade.Invoke(intRootValue, intAccuracy)
            f = Calc.Invoke(intRootValue)
            For intIterations = 1 To NroIterations
                WaitStepping()
                If intEnableAnimation Then
                    DrawPointMethod(g, intRootValue, f, intIterations, Color.Green)
                    DrawTangentMethod(g, intRootValue, f, Df, False)
                End If

                If (((intRootValue - Xh) * Df - f) * ((intRootValue - Xl) * Df - f) > 0 _
                    Or (Abs(2 * f) > Abs(Dxold * Df))) Then 'Bisect if Newton out of range,
                    Dxold = Dx                              ' or not decreasing fast enough
                    Dx = 0.5 * (Xh - Xl)
                    intRootValue = Xl + Dx
                    If Xl = intRootValue Then     'Change in root is negligible.
                        FinalRange = intRootValue
                        intRootFound = True
                        If EnableAnimation Then
                            DrawPointMethod(g, Xl, Yl, intIterations, Color.Blue)
                        End If
                        RaiseEvent RootFound(Me, New EventArgs)
                        Return FinalRange
                    End If
                Else
                    'Newton step acceptable. Take it
                    If Df = 0 Then
                        MessageManager.Send(Me, New MessageEventArgs("A point have 0 as derivade" & vbCr & _
                    "The tangent line go to infinite" & vbCr & "Change the limits and try again", _
                         MessageEventArgs.EMessageType.etInformation))
                        'Because mathematical methods
                        Exit Function
                    End If
                    Dxold = Dx
                    Dx = f / Df
                    Xtmp = intRootValue
                    intRootValue = intRootValue - Dx
                    If Xtmp = intRootValue Then
                        FinalRange = intRootValue
                        intRootFound = True
                        If intEnableAnimation Then
                            DrawPointMethod(g, Xl, Yl, intIterations, Color.Blue)
                        End If
                        RaiseEvent RootFound(Me, New EventArgs)
                        Return FinalRange
                    End If
                End If
                If Abs(Dx) < intAccuracy Then
                    FinalRange = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Return FinalRange
                End If
                Df = Derivade.Invoke(intRootValue, intAccuracy)
                f = Calc.Invoke(intRootValue)
                If f < 0 Then
                    Xl = intRootValue
                Else
                    Xh = intRootValue
                End If

            Next
            MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
             MessageEventArgs.EMessageType.etWarning))

        End If
        Return FinalRange
    End Function

#End Region

#Region "Ridders Method"

    Public Function FRRidders(ByVal Calc As OperSingleDelegate) As Single
        'Ridders Method over Function
        'Default Values
        Return FRRidders(intDefaultRange.Min, intDefaultRange.Max, Calc)

    End Function

    ''' <summary>
    ''' Ridders needs a sign change; each pass calls Calc twice, at the midpoint and at the new
    ''' estimate.
    ''' </summary>
    Public Function FRRidders(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'Ridders Method over Function
        'this is other of powerfull methods. It doesn't require derivade.
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it. Not past of NewtonRaphson
        Dim fnc, Xm, f1, F2 As Single
        Dim s, Xnew, F3 As Single, Xh, Xl As Single
        intRootFound = False
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        intIterations = 0
        If (f1 > 0 And F2 < 0) Or (f1 < 0 And F2 > 0) Then
            Xl = X1
            Xh = X2
            ' Far-off start value so the convergence test on the first pass cannot succeed for
            ' any ordinary Xnew.
            intRootValue = -1.11E+30
            For intIterations = 1 To NroIterations
                Xm = 0.5 * (Xl + Xh)
                F3 = Calc.Invoke(Xm)
                ' Example: f1 = -1, F2 = 4, F3 = 1 gives s = Sqrt(1 + 4), about 2.236. While
                ' f1 and F2 have opposite signs, f1*F2 is negative and s exceeds Abs(F3).
                s = F3 * F3 - f1 * F2
                If s < 0 Then s = -s
                s = Sqrt(s)
                If s = 0 Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
                ' Continuing the example with Xl = 0, Xh = 2: Xm = 1 and f1 < F2, so Xnew = 1
                ' - 1*1/2.236, about 0.553, which stays between Xl and Xh.
                If f1 >= F2 Then
                    Xnew = Xm + (Xm - Xl) * F3 / s
                Else
                    Xnew = Xm - (Xm - Xl) * F3 / s
                End If
                ' Converged when the new estimate is within Accuracy of the last one. The
                ' value returned is the last estimate, not Xnew.
                If (Abs(Xnew - intRootValue) <= intAccuracy) Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
                intRootValue = Xnew
                fnc = Calc.Invoke(intRootValue)
                ' This overload returns here without raising RootFound.
                If fnc = 0 Then
                    FRRidders = intRootValue
                    intRootFound = True
                    Exit Function
                End If
                ' Keep whichever pair still has opposite signs, trying Xm with the new
                ' estimate first. Xl and Xh are not kept in ascending order; the formulas only
                ' need their signs to differ.
                If Sign(fnc) <> Sign(F3) Then
                    Xl = Xm
                    f1 = F3
                    Xh = intRootValue
                    F2 = fnc
                ElseIf Sign(fnc) <> Sign(f1) Then
                    Xh = intRootValue
                    F2 = fnc
                ElseIf Sign(fnc) <> Sign(F2) Then
                    Xl = intRootValue
                    f1 = fnc
                Else
                    '            Never get here
                    MessageManager.Send(Me, New MessageEventArgs("Never get here", MessageEventArgs.EMessageType.etError))

                    Exit Function
                End If
                If (Abs(Xh - Xl) <= intAccuracy) Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
            Next
            MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                        MessageEventArgs.EMessageType.etWarning))
        ElseIf f1 = 0 Then
            FRRidders = X1
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        ElseIf F2 = 0 Then
            FRRidders = X2
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        Else
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed", MessageEventArgs.EMessageType.etError))

        End If
    End Function

    Public Function FRRidders(ByVal g As Graphics, ByVal Calc As OperSingleDelegate) As Single
        'Ridders Method over Function
        'Default Values
        Return FRRidders(g, intDefaultRange.Min, intDefaultRange.Max, Calc)

    End Function

    Public Function FRRidders(ByVal g As Graphics, ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'Ridders Method over Function
        'this is other of powerfull methods. It doesn't require derivade.
        'it call function point and derivade function pointer (paas in c)
        'few times for calculate it. Not past of NewtonRaphson
        Dim fnc, Xm, f1, F2 As Single
        Dim s, Xnew, F3 As Single, Xh, Xl As Single
        intIterations = 0
        intRootFound = False
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        If (f1 > 0 And F2 < 0) Or (f1 < 0 And F2 > 0) Then
            Xl = X1
            Xh = X2
            intRootValue = -1.11E+30
            For intIterations = 1 To NroIterations
                WaitStepping()
                Xm = 0.5 * (Xl + Xh)
                F3 = Calc.Invoke(Xm)
                s = F3 * F3 - f1 * F2
                If s < 0 Then s = -s
                s = Sqrt(s)
                If s = 0 Then
                    FRRidders = intRootValue
                    intRootFound = True
                    If intEnableAnimation Then
                        DrawPointMethod(g, Xl, f1, intIterations, Color.Blue)
                    End If
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
                If f1 >= F2 Then
                    Xnew = Xm + (Xm - Xl) * F3 / s
                Else
                    Xnew = Xm - (Xm - Xl) * F3 / s
                End If
                If (Abs(Xnew - intRootValue) <= intAccuracy) Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
                intRootValue = Xnew
                fnc = Calc.Invoke(intRootValue)
                If intEnableAnimation Then
                    DrawPointMethod(g, Xnew, fnc, intIterations, Color.Green)
                End If
                If fnc = 0 Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
                If Sign(fnc) <> Sign(F3) Then
                    Xl = Xm
                    f1 = F3
                    Xh = intRootValue
                    F2 = fnc
                ElseIf Sign(fnc) <> Sign(f1) Then
                    Xh = intRootValue
                    F2 = fnc
                ElseIf Sign(fnc) <> Sign(F2) Then
                    Xl = intRootValue
                    f1 = fnc
                Else
                    '            Never get here
                    MessageManager.Send(Me, New MessageEventArgs("Never get here", MessageEventArgs.EMessageType.etError))

                    Exit Function
                End If
                If (Abs(Xh - Xl) <= intAccuracy) Then
                    FRRidders = intRootValue
                    intRootFound = True
                    RaiseEvent RootFound(Me, New EventArgs)
                    Exit Function
                End If
            Next
            MessageManager.Send(Me, New MessageEventArgs("Maximun number of iterations exceeded", _
                        MessageEventArgs.EMessageType.etWarning))
        ElseIf f1 = 0 Then
            FRRidders = X1
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        ElseIf F2 = 0 Then
            FRRidders = X2
            intRootFound = True
            RaiseEvent RootFound(Me, New EventArgs)
        Else
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed", MessageEventArgs.EMessageType.etError))

        End If
    End Function


#End Region

#Region "Bisection Method"


    Public Function FRbisection(ByVal Calc As OperSingleDelegate) As Single
        'Bisect Method over Function (similar to BrackedOut function)
        'Default Values
        Return FRbisection(intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function
    Public Function FRbisection(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'One of the first methods implemented and by far the most reliable
        'it require a feval for calculate it. (feval) in c is a function
        'pointer. The name is from Matlab.
        Dim fmid, f1, F2 As Single
        Dim Dx, Xmid As Single
        intRootFound = False
        intIterations = 0
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        ' Unlike Ridders and Safe Newton, an exact zero at either end is refused as
        ' unbracketed.
        If f1 * F2 >= 0 Then
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection Method", _
                    MessageEventArgs.EMessageType.etError))

            Exit Function
        End If
        ' intRootValue starts on the negative side and Dx is signed toward the positive side,
        ' so halving and adding always moves toward the sign change.
        If f1 < 0 Then
            Dx = X2 - X1
            intRootValue = X1
        Else
            Dx = X1 - X2
            intRootValue = X2
        End If
        ' Runs up to 51 passes. Example: X1 = -10, X2 = 10 and Accuracy 0.005 need 12
        ' halvings, since 20/2^12 is about 0.0049. Running out sends no message and returns 0.
        For intIterations = 0 To NroIterations
            WaitStepping()
            Dx = Dx * 0.5
            Xmid = intRootValue + Dx
            fmid = Calc.Invoke(Xmid)
            ' fmid <= 0 advances the negative end. Otherwise the positive end becomes Xmid
            ' implicitly, since only intRootValue and Dx are kept.
            If fmid <= 0 Then intRootValue = Xmid
            If Abs(Dx) < intAccuracy Or fmid = 0 Then
                FRbisection = intRootValue
                intRootFound = True
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If
        Next

    End Function

    Public Function FRbisection(ByVal g As Graphics, ByVal Calc As OperSingleDelegate) As Single
        'Bisect Method over Function (similar to BrackedOut function)
        'Default Values
        Return FRbisection(g, intDefaultRange.Min, intDefaultRange.Max, Calc)
    End Function

    Public Function FRbisection(ByVal g As Graphics, ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Single
        'One of the first methods implemented and by far the most reliable
        'it require a feval for calculate it. (feval) in c is a function
        'pointer. The name is from Matlab.
        Dim fmid, f1, F2 As Single
        Dim Dx, Xmid As Single
        intRootFound = False
        intIterations = 0
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        If f1 * F2 >= 0 Then
            MessageManager.Send(Me, New MessageEventArgs("Roots must be bracketed for bisection Method", _
                   MessageEventArgs.EMessageType.etError))

            Exit Function
        End If
        If f1 < 0 Then
            Dx = X2 - X1
            intRootValue = X1
        Else
            Dx = X1 - X2
            intRootValue = X2
        End If
        For intIterations = 0 To NroIterations
            WaitStepping()
            Dx = Dx * 0.5
            Xmid = intRootValue + Dx
            fmid = Calc.Invoke(Xmid)
            If intEnableAnimation Then
                DrawPointMethod(g, Xmid, fmid, intIterations, Color.Green)
            End If

            If fmid <= 0 Then intRootValue = Xmid
            If Abs(Dx) < intAccuracy Or fmid = 0 Then
                FRbisection = intRootValue
                intRootFound = True
                If EnableAnimation Then
                    DrawPointMethod(g, intRootValue, fmid, intIterations, Color.Green)
                End If
                RaiseEvent RootFound(Me, New EventArgs)
                Exit Function
            End If
        Next
    End Function


#End Region

#Region "ROOT BRAKET"
    ''' <summary>
    ''' Uses BracketsNumber as the step count and BracketIterations as the cap on intervals
    ''' found.
    ''' </summary>
    Public Sub BrackedIn(ByVal Ranges As RangeF(), ByVal Calc As OperSingleDelegate)
        'Search all ranges with calc funcion that has root graphically showed
        BrackedIn(Ranges, intBracketSteps, intBracketIterations, Calc)
    End Sub
    ''' <summary>
    ''' Scans Ranges(0) in equal steps and records every sub-interval whose end values do not
    ''' share a sign.
    ''' </summary>
    Public Sub BrackedIn(ByVal Ranges As RangeF(), ByVal Steps As Integer, ByVal MaxIterations As Integer, ByVal Calc As OperSingleDelegate)
        ' BUSCA INTERVALOS DONDE EXISTAN RAICES
        Dim Dx, f1, F2 As Single
        Dim i, Nb As Integer

        Nb = 0   ' Acumulador de Ranges encontrados de las raices buscadas
        ARanges = Nothing
        ' Only Ranges(0) is scanned, so the array must hold at least one element. Example:
        ' Ranges(0).dx = 20 with 50 steps gives samples 0.4 apart.
        Dx = Ranges(0).dx / Steps   ' Delta dx
        Dim Xi As Single = Ranges(0).Min ' Temporary Range valor
        ' F2 carries the previous sample's value, so Calc runs once per step, Steps + 1 times
        ' in total.
        F2 = Calc.Invoke(Xi)   ' Calculando Yk = F(Xk)
        For i = 1 To Steps      ' Hallando los Intervalos con cambios de  signo
            ' Xi grows by repeated Single addition, so the last sample can drift slightly from
            ' the exact upper end.
            Xi = Xi + Dx
            f1 = Calc.Invoke(Xi)
            ' <= 0 counts a sign change or an exact zero at either sample. A zero that falls
            ' on a grid point is therefore reported in the interval ending there and again in
            ' the one starting there.
            If f1 * F2 <= 0 Then
                ReDim Preserve ARanges(Nb)
                ARanges(Nb) = New RangeF(Xi - Dx, Xi)
                Nb = Nb + 1
                ' MaxIterations caps the number of intervals recorded, not the number of
                ' samples; once Nb reaches it the scan stops early.
                If MaxIterations = Nb Then
                    Ranges = ARanges
                    Exit Sub
                End If

            End If
            ' Pasando a la sguiente iteración  Y2 = Y1  --> X2 = X1
            F2 = f1
        Next i

        ' Ranges and MaxIterations are ByVal, so these assignments stay local; callers read
        ' the intervals through KnownRanges and KnownRangesCount.
        Ranges = ARanges
        MaxIterations = Nb
    End Sub

    Public Function BrackedOut(ByVal R As RangeF, ByVal Calc As OperSingleDelegate) As Boolean
        Return BrackedOut(R.Min, R.Max, Calc)
    End Function

    ''' <summary>
    ''' Widens X1..X2 up to Ntry times until the values change sign; the bracket found becomes
    ''' Range.
    ''' </summary>
    Public Function BrackedOut(ByVal X1 As Single, ByVal X2 As Single, ByVal Calc As OperSingleDelegate) As Boolean
        Dim f1, F2 As Single
        Dim j As Integer
        If X1 = X2 Then
            MessageManager.Send(Me, New MessageEventArgs("Bad Initial Range, Correct and try Again", MessageEventArgs.EMessageType.etError))
            Return False
        End If
        f1 = Calc.Invoke(X1)
        F2 = Calc.Invoke(X2)
        For j = 1 To Ntry
            If f1 * F2 < 0 Then
                Range = New RangeF(X1, X2)
                Return True
            End If
            ' Only the end with the smaller value moves, by Factor times the span.
            If Abs(f1) < Abs(F2) Then
                X1 += Factor * (X1 - X2)
                f1 = Calc.Invoke(X1)
            Else
                X2 += Factor * (X2 - X1)
                F2 = Calc.Invoke(X2)
            End If
        Next
        Return False
    End Function


#End Region
#Region "Events"
    ''' <summary>
    ''' On success RootFound is raised after RootValue and RootFounded are set, so handlers can
    ''' read both.
    ''' </summary>
    Public Delegate Sub RootFoundEventHandler(ByVal sender As Object, _
ByVal e As EventArgs)
    ''' <summary>
    ''' Raised by the Range, Min and Max setters.
    ''' </summary>
    Public Delegate Sub RangeChangeEventHandler(ByVal sender As Object, _
    ByVal e As EventArgs)

#End Region

#Region "Draw Methods Definition"
    ''' <summary>
    ''' Label receives the iteration number converted to text, or "" for an unlabelled point.
    ''' </summary>
    Public Delegate Sub DrawPoint(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal Label As String, ByVal ptColor As Color)
    ''' <summary>
    ''' Parameter order is x1, x2, y1, y2, not two x, y pairs.
    ''' </summary>
    Public Delegate Sub DrawLine(ByVal g As Graphics, ByVal x1 As Single, ByVal x2 As Single, ByVal y1 As Single, ByVal y2 As Single)
    ''' <summary>
    ''' Pend receives the slope at (x1, y1); the calls shown always pass blnNoEnd = False.
    ''' </summary>
    Public Delegate Sub DrawTangent(ByVal g As Graphics, ByVal x1 As Single, ByVal y1 As Single, ByVal Pend As Single, ByVal blnNoEnd As Boolean)
#End Region

End Class
