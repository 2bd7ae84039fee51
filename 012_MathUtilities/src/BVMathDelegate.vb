' Wraps one calculator object so callers can evaluate it on a Single, read the real or imaginary
' part of the result, and estimate the derivative of either part. The object may implement ICalcS,
' ICalcSC or ICalcU, and each evaluation checks its runtime type to choose how to call it. The two
' derivative methods evaluate the Single wrappers on both sides of a point and take a central
' difference.
Option Strict On
Option Explicit On 


Imports CYSANEX.Math


Public Class BVMathDelegate
    ''' <summary>
    ''' Holds an ICalcS, ICalcSC, ICalcU or Nothing; every evaluation casts it again by type.
    ''' </summary>
    Protected objCalc As Object

    Sub New()
    End Sub

    Sub New(ByVal CalcObject As ICalcS)
        objCalc = CType(CalcObject, Object)
    End Sub
    Sub New(ByVal CalcObject As ICalcSC)
        objCalc = CType(CalcObject, Object)
    End Sub
    Sub New(ByVal CalcObject As ICalcU)
        objCalc = CType(CalcObject, Object)
    End Sub


    Public Property SelectedObject() As Object
        Get
            Return objCalc
        End Get
        Set(ByVal Value As Object)
            Dim b As Boolean
            ' Rejected values throw before assignment, so the previous object stays selected.
            If TypeOf Value Is ICalcS OrElse TypeOf Value Is ICalcSC Then
                b = True
            ElseIf TypeOf Value Is ICalcU Then
                b = True
            Else
                b = False
            End If

            If b Then
                objCalc = Value
            Else
                b = Value Is Nothing
                If b Then
                    objCalc = Value
                Else
                    Throw New Exception("Invalid Type")
                End If
            End If
        End Set
    End Property


    Public Function DerivadeDelegate(ByVal s1 As Single, ByVal ds As Single) As Single
        Dim f1 As Single
        Dim f2 As Single
        ' A zero increment would divide by zero in either branch below.
        If ds = 0 Then _
            Throw New OverflowException("Error at increment value")

        ' The step is relative, s1*ds on each side: x², s1=2, ds=0.01 gives f(1.98)=3.9204 and
        ' f(2.02)=4.0804, so 0.5*0.16/0.02=4.
        If s1 <> 0 Then
            f1 = Calc(s1 * (1 - ds))
            f2 = Calc(s1 * (1 + ds))
            Return 0.5F * (f2 - f1) / (s1 * ds)
        Else
            ' At zero a relative step would have no width, so ds is used as an absolute step.
            f1 = Calc(s1 - ds)
            f2 = Calc(s1 + ds)
            Return 0.5F * (f2 - f1) / ds
        End If
    End Function
    ''' <summary>
    ''' Same central difference as DerivadeDelegate, applied to the imaginary part of each result.
    ''' </summary>
    Public Function DerivadeDelegateI(ByVal s1 As Single, ByVal ds As Single) As Single
        Dim f1 As Single
        Dim f2 As Single
        If ds = 0 Then _
            Throw New OverflowException("Error at increment value")

        If s1 <> 0 Then
            f1 = CalcImaginary(s1 * (1 - ds))
            f2 = CalcImaginary(s1 * (1 + ds))
            Return 0.5F * (f2 - f1) / (s1 * ds)
        Else
            f1 = CalcImaginary(s1 - ds)
            f2 = CalcImaginary(s1 + ds)
            Return 0.5F * (f2 - f1) / ds
        End If
    End Function

    Public Function Calc(ByVal s As ComplexUndefinied) As ComplexUndefinied
        ' Works only when the object implements ICalcU; other kinds fail the cast.
        Return (DirectCast(objCalc, ICalcU).Calc(s))
    End Function

    Public Function CalcImaginary(ByVal s As Single) As Single
        Dim ret As Single
        Dim v As ComplexUndefinied
        Dim c1, c2 As ComplexUndefinied

        If TypeOf objCalc Is ICalcU Then
            ' The attribute check decides whether s goes in as the real or the imaginary part of
            ' the argument.
            If RealVariableIsMainAttribute.IsRealMain(objCalc) <> 0 Then
                v = New ComplexUndefinied(s, 0)
                c1 = CType(objCalc, ICalcU).Calc(v)
                ret = CType(c1.Imaginary, Single)
            Else
                c2 = New ComplexUndefinied(0, s)
                c1 = CType(objCalc, ICalcU).Calc(c2)
                ret = CType(c1.Imaginary, Single)
            End If
        ElseIf TypeOf objCalc Is ICalcSC Then
            c2 = CType(objCalc, ICalcSC).Calc(CType(s, Double))
            ret = CType(c2.Imaginary, Single)
        ElseIf TypeOf objCalc Is ICalcS Then
            ' A real-valued ICalcS has no imaginary part.
            ret = 0
        Else
        End If
        CalcImaginary = ret
    End Function

    Public Function Calc(ByVal s As Single) As Single
        Dim ret As Single
        Dim v As ComplexUndefinied
        Dim c1, c2 As ComplexUndefinied

        ' ICalcU is tested first, so an object that implements several of these interfaces takes
        ' this branch; with no match, or with Nothing selected, ret keeps its default of 0.
        If TypeOf objCalc Is ICalcU Then
            If RealVariableIsMainAttribute.IsRealMain(objCalc) <> 0 Then
                v = New ComplexUndefinied(s, 0)
                c1 = CType(objCalc, ICalcU).Calc(v)
                ret = CType(c1.Real, Single)
            Else
                c2 = New ComplexUndefinied(0, s)
                c1 = CType(objCalc, ICalcU).Calc(c2)
                ret = CType(c1.Real, Single)

            End If
        ElseIf TypeOf objCalc Is ICalcSC Then
            c2 = CType(objCalc, ICalcSC).Calc(CType(s, Double))
            ret = CType(c2.Real, Single)
        ElseIf TypeOf objCalc Is ICalcS Then
            ret = CType(CType(objCalc, ICalcS).Calc(s), Single)
        Else

        End If
        Calc = ret
    End Function
End Class
