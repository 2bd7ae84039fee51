Option Explicit On 
Option Strict On

''' <summary>
''' Shared helpers that compute the next or previous value when stepping a plot axis. They cover
''' power-of-two, 45-degree, logarithmic, 1-2-5 and octave steps.
''' </summary>
Public Class BVStepUtil

#Region " Variables Constantes "

    Private Const Step45Degrees As Integer = 45

#End Region

#Region "Funciones de calculo"

    ''' <summary>
    ''' Calcula un paso pot2 superior o inferior al valor indicado
    ''' </summary>
    ''' <param name="value">Valor Actual</param>
    ''' <param name="Up">Indica si se calcula un valor Superior o Inferior</param>
    ''' <returns>Paso Incremental o decremental</returns>
    ''' <remarks>useful with Orders</remarks>
    Public Shared Function GetPowerOf2(ByVal value As Single, ByVal Up As Boolean) As Long
        If Up Then
            Return NextPowerOfTwo(value)
        Else
            Return PreviousPowerOfTwo(value)
        End If
    End Function

    ''' <summary>
    ''' Paso +- 45 grados
    ''' </summary>
    Public Shared Function UpDown45Degrees(ByVal Valor As Single, ByVal blnUp As Boolean) As Single
        ' CLng rounds to the nearest whole number, and \ truncates toward zero, so the value
        ' first snaps to a multiple of 45 toward zero. For example, 100 snaps to 90, then goes
        ' up to 135 or down to 45, and -100 snaps to -90, then goes to -45 or -135.
        UpDown45Degrees = CSng(Step45Degrees * (CLng(Valor) \ Step45Degrees))

        If blnUp Then
            UpDown45Degrees += Step45Degrees
        Else
            UpDown45Degrees -= Step45Degrees
        End If
    End Function

    ''' <summary>
    ''' Calcula el incremento logaritmico de una variable donde el numero sera potencia de un logaritmo en base 10
    ''' </summary>
    Public Shared Function IncExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single

        ' The value goes through RoundLog twice: before it is doubled or halved, and again
        ' afterwards in the direction of the step.
        IncExp = CSng(RoundLog(Valor, blnInc))

        If blnInc Then
            IncExp = 2.0! * IncExp

            Return CSng(RoundLog(IncExp, True))

        Else
            IncExp = CSng(0.5R * IncExp)

            Return CSng(RoundLog(IncExp, False))

        End If

    End Function

    ''' <summary>
    ''' Calcula el incremento logaritmico de una variable cuya base son 10 tanto en numeros Positivos como negativos
    ''' </summary>
    ''' <param name="Valor">Valor del que partirmos</param>
    ''' <param name="blnInc">Indica si el calculo es incremental o decremental</param>
    ''' <returns>nuevo Valor Incrementado o Decrementado</returns>
    Public Shared Function IncPosOrNegExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim tmpValor As Single
        Dim tmpOut As Single
        tmpValor = System.Math.Abs(Valor)

        ' For a negative value, increasing it means shrinking its magnitude, so the direction
        ' is swapped before stepping the absolute value and the sign is restored afterwards.
        If Valor > 0 Then

            Select Case blnInc
                Case True
                    tmpOut = BVStepUtil.IncExp(tmpValor, True)
                Case False
                    tmpOut = BVStepUtil.IncExp(tmpValor, False)
            End Select

        Else

            Select Case blnInc
                Case True
                    tmpOut = BVStepUtil.IncExp(tmpValor, False)
                Case False
                    tmpOut = BVStepUtil.IncExp(tmpValor, True)
            End Select

            tmpOut = -tmpOut

        End If

        Return tmpOut
    End Function

    ''' <summary>
    ''' Calcula incrementos o decrementos logaritmicos de numeros reales pasando por cero indicando un valor al que se limita 
    ''' que es el que se utiliza cuando el valor actual es 0
    ''' </summary>
    ''' <param name="Valor">Valor Actual desde el que se parte para calcular el nuevo incremento o decremento</param>
    ''' <param name="blnInc">Indica si el calculo es incremental o decremental</param>
    ''' <param name="LimitToChange">Valor que se aplica en caso de que el valor de origen sea 0, ya que logaritmicamente no se le puede aplicar ningun nuevo valor</param>
    ''' <returns>Valor Decrementado o Incrementado</returns>
    Public Shared Function IncPosToFromNegExp(ByVal Valor As Single, ByVal blnInc As Boolean, ByVal LimitToChange As Single) As Single
        Dim tmpOut As Single

        ' Zero cannot be stepped logarithmically, so it jumps straight to plus or minus
        ' LimitToChange.
        If Valor = 0 Then
            If blnInc Then
                Return LimitToChange
            Else
                Return -LimitToChange
            End If
        End If

        tmpOut = BVStepUtil.IncPosOrNegExp(Valor, blnInc)

        ' Any result smaller in magnitude than the limit becomes 0, so stepping down from a
        ' positive value passes through 0 before reaching -LimitToChange.
        If System.Math.Abs(tmpOut) < LimitToChange Then
            tmpOut = 0
        End If

        Return tmpOut

    End Function

    ''' <summary>
    ''' Steps the value by a power of ten of its own order. For example, 300 goes up to 400 and
    ''' down to 200. At an exact power of ten, a positive value steps down by the next smaller
    ''' order, so 100 goes up to 200 but down to 90.
    ''' </summary>
    Public Shared Function IncSameOrder(ByVal Valor As Single, ByVal Arriba As Boolean, ByVal blnSmall As Boolean) As Single
        Dim tmpIncremento As Single
        Dim dlbLog As Single

        If Valor <> 0 Then
            'Si es mayor que 0, se calcula el logaritmo y se redondea al primer entero,
            ' si hay que subir este sera la potencia de diez (Positivo o negativo)
            ' si hay que bajar, y su valor actual no es 1, este sera la potencia de 10 del incremento (Positiva o negativa)
            ' si hay que bajar y su valor es 1, el incemento sera 10 elevado a potencia anterior (Positiva o negativa)
            dlbLog = (CSng(System.Math.Log10(System.Math.Abs(Valor))))
            ' When the magnitude is 1 or less, the step is fixed at 1. On every path the
            ' increment stays at least 1, so the CLng divisor below is never zero.
            If dlbLog > 0 Then

                If Int(dlbLog) < dlbLog And Not (Arriba) Then
                    tmpIncremento = CSng(10 ^ Int(dlbLog))
                ElseIf Int(dlbLog) < dlbLog And (Arriba) Then
                    tmpIncremento = CSng(10 ^ Int(dlbLog))
                ElseIf Int(dlbLog) = dlbLog And Arriba Then
                    If Valor < 0 Then
                        tmpIncremento = CSng(10 ^ (dlbLog - 1))
                    Else
                        tmpIncremento = CSng(10 ^ dlbLog)
                    End If
                ElseIf Int(dlbLog) = dlbLog And Not (Arriba) Then
                    If Valor < 0 Then
                        tmpIncremento = CSng(10 ^ dlbLog)
                    Else
                        tmpIncremento = CSng(10 ^ (dlbLog - 1))
                    End If
                End If

                ' The increment is divided only when it is 10 or more, so it never drops below
                ' 1.
                If blnSmall And tmpIncremento >= 10 Then tmpIncremento /= 10

            Else
                dlbLog = 0
                tmpIncremento = 1
            End If

            If Arriba Then
                ' The value is truncated toward zero to a multiple of the increment before the
                ' step is added or subtracted.
                Return tmpIncremento * (CLng(Valor) \ CLng(tmpIncremento)) + tmpIncremento
            ElseIf Not (Arriba) And Valor = 1 Then
                Return tmpIncremento * (CLng(Valor) \ CLng(tmpIncremento)) - tmpIncremento
            ElseIf Not (Arriba) Then
                ' A down-step stops at one increment instead of reaching zero. For example,
                ' 150 with an increment of 100 returns 100.
                If Valor > tmpIncremento AndAlso System.Math.Abs(Valor - tmpIncremento) < tmpIncremento Then
                    IncSameOrder = tmpIncremento
                Else
                    Return tmpIncremento * (CLng(Valor) \ CLng(tmpIncremento)) - tmpIncremento
                End If
            ElseIf Valor = 0 And Arriba Then
                Return 1
            Else
                Return -1
            End If
        Else
            ' Zero steps to plus or minus 1.
            If Arriba Then
                Return 1
            Else
                Return -1
            End If
        End If

    End Function

    ''' <summary>
    ''' Calcula el incremento LowExp de una variable cuya base son 10 en numeros Positivos como negativos pero conservando el signo
    ''' </summary>
    ''' <param name="Valor">Valor Actual</param>
    ''' <param name="blnInc">Situarse Incremento o decremento</param>
    ''' <param name="LimitToChange">Valor minimo que se le aplica al paraminetro si su valor actual es 0</param>
    Public Shared Function IncPosToFromNegLowExp(ByVal Valor As Single, ByVal blnInc As Boolean, ByVal LimitToChange As Single) As Single
        Dim tmpOut As Single

        If Valor = 0 Then
            If blnInc Then
                Return LimitToChange
            Else
                Return -LimitToChange
            End If
        End If

        tmpOut = BVStepUtil.LowExpPosNeg(Valor, blnInc)

        If System.Math.Abs(tmpOut) < LimitToChange Then
            tmpOut = 0
        End If

        Return tmpOut
    End Function

    ''' <summary>
    ''' Calcula un incremento Low Exp para numeros que pueden ser Positivos o negativos. El exponente lo despreciamos.
    ''' </summary>
    ''' <param name="Valor">Valor Actial</param>
    Public Shared Function LowExpPosNeg(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        Dim tmpValor As Single
        Dim tmpOut As Single

        tmpValor = System.Math.Abs(Valor)

        If Valor > 0 Then

            Select Case blnInc
                Case True
                    tmpOut = BVStepUtil.LowExp(tmpValor, True)
                Case False
                    tmpOut = BVStepUtil.LowExp(tmpValor, False)
            End Select

        Else

            Select Case blnInc
                Case True
                    tmpOut = BVStepUtil.LowExp(tmpValor, False)
                Case False
                    tmpOut = BVStepUtil.LowExp(tmpValor, True)
            End Select

            tmpOut = -tmpOut

        End If

        Return tmpOut

    End Function

    ''' <summary>
    ''' Calcula el incremento LowExp para numeros positivos. el exponente lo despreciamos
    ''' </summary>
    ''' <param name="Valor">Valor actual</param>
    ''' <param name="blnInc">Indica si el calculo es incremental o decremental</param>
    ''' <returns>Valor Incrementado o Decrementado</returns>
    Public Shared Function LowExp(ByVal Valor As Single, ByVal blnInc As Boolean) As Single
        ' The value is split into a mantissa and a power of ten taken from Order. The mantissa
        ' then moves by 0.1 below 1.6, 0.2 below 3, 0.5 below 5, and 1 otherwise. For example,
        ' a mantissa of 2.5 goes up to 2.7 times the scale.
        Dim dlbIncremento As Single
        Dim dlbValor As Single
        Dim lngLog As Single

        lngLog = CSng(Order(Valor))
        dlbValor = CSng(Valor / (10 ^ lngLog))

        If dlbValor < 1.6 Then
            dlbIncremento = 0.1!
        ElseIf dlbValor < 3 Then
            dlbIncremento = 0.2!
        ElseIf dlbValor < 5 Then
            dlbIncremento = 0.5!
        Else
            dlbIncremento = 1.0!
        End If

        If Not blnInc Then
            dlbIncremento = -dlbIncremento
        End If


        ' A mantissa up to 5 is rounded to one decimal, and a larger one is floored to a whole
        ' number, so each step lands on the same grid.
        If dlbValor <= 5 Then
            dlbValor = CSng(CInt(dlbValor * 10.0!) / 10.0R)
        Else
            dlbValor = CSng(System.Math.Floor(dlbValor))
        End If

        If blnInc Then

            Return CSng(((dlbValor + dlbIncremento) * 10 ^ lngLog))

        Else

            ' Going down, the stepped mantissa is rounded to whole tenths of the scale.
            Return CSng(CInt((dlbValor + dlbIncremento) * 10.0!) * 10.0! ^ (lngLog - 1.0!))

        End If

    End Function

#Region "Grid Steps"

    ''' <summary>
    ''' Paso Up Down de octavas de bajas frecuencias
    ''' </summary>
    ''' <remarks>
    ''' requiere una exactiud del paso 1/8 de Octava para aplicar los pasos</remarks>
    Public Shared Function UpDwnOctavas(ByVal Valor As Single, ByVal Arriba As Boolean) As Single
        Dim dlbTemp As Single
        Dim lngLog As Single

        If Valor <> 0 Then
            lngLog = CSng(System.Math.Log10(System.Math.Abs(Valor)))
        Else
            If Debugger.IsAttached Then Debugger.Break()

            lngLog = 0
        End If

        If Arriba Then
            ' The scale is 10 raised to the whole part of the log. lngLog is reused to hold
            ' the leading digit with one decimal.
            dlbTemp = CSng(10 ^ Int(lngLog))

            lngLog = CSng(Int(((Valor * 10.0!) / dlbTemp)) / 10.0!)

            ' Going up follows 1 to 2, 2 to 5, and 5 to 10 times the scale. For example, 300
            ' (scale 100, digit 3.0) becomes 500.
            If lngLog >= 5 Then
                dlbTemp = 10.0! * dlbTemp
            ElseIf lngLog >= 2 Then
                dlbTemp = 5.0! * dlbTemp
            ElseIf lngLog >= 1 Then
                dlbTemp = 2.0! * dlbTemp
            Else
                If Debugger.IsAttached Then Debugger.Break()
            End If
        Else

            dlbTemp = CSng(10 ^ Int(lngLog))

            lngLog = CSng(Int(((Valor * 10.0!) / dlbTemp)) / 10.0!)

            ' Going down gives half the scale for a digit of 1 or less. It
            ' gives the scale itself up to 2, twice the scale up to 5, and five times the
            ' scale up to 10. For example, 100 becomes 50 and 300 becomes 200.
            If lngLog <= 1.0! Then
                dlbTemp = CSng(dlbTemp / 2.0!)
            ElseIf lngLog <= 2.0! Then
                dlbTemp = CSng(dlbTemp)
            ElseIf lngLog <= 5.0! Then
                dlbTemp = 2.0! * dlbTemp
            ElseIf lngLog <= 10.0! Then
                dlbTemp = 5.0! * dlbTemp
            Else
                Debugger.Break()
            End If
        End If

        Return dlbTemp
    End Function

#End Region

#End Region

End Class
