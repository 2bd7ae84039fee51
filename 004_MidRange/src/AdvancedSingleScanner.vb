''' <summary>
''' Adds an exponential mode in which intStep is measured in decades of log10, so every step
''' multiplies the value by the same ratio.
''' </summary>
Public Class AdvancedSingleScanner
    Inherits LinearSingleScanner

#Region "Module VARIABLES"
    ' Indicates which kind of increment is going to be Used when calculating the next value    
    Dim StepT As TypeOfIncrement
    Protected StepTmp As Single
#End Region

#Region "Module INIT/TERM"

    Public Sub New()
        MyBase.new()
        StepT = TypeOfIncrement.Linear
    End Sub

    ''' <summary>
    ''' Creates a SingleScan
    ''' </summary>
    ''' <param name="max">Max indicates the upper limit of valid values
    ''' this value should be below or equal to the upper value of the power that needs the coefficient.</param>
    ''' <param name="min">Min indicates the lower limit of valid values
    ''' this value should be lower than the upper value of the power that needs the coefficient.</param>
    ''' <param name="steps">This property allows the Scanner to calculate the mim increment allowed to step</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal max As Single, ByVal min As Single, ByVal steps As Long)
        MyBase.new(max, min, steps)
        StepT = TypeOfIncrement.Linear
    End Sub
#End Region

#Region "Module Properties"

#Region "prop"

    ''' <summary>
    ''' Must stay below FinalValue. A rejected value leaves the range as is and sends an error
    ''' message instead of throwing. An accepted one restarts the scan at the new Min.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property InitialValue() As Single
        Get
            Return intRange.Min
        End Get
        Set(ByVal Value As Single)
            If Value < intRange.Max Then
                intRange.Min = Value
                UpdateValues()
            Else
                RaiseSendMessage(Me, New garviTor.MessageEventArgs("Initial Value must lower than End Value", garviTor.MessageEventArgs.EMessageType.EError))
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property FinalValue() As Single
        Get
            Return intRange.Max
        End Get
        Set(ByVal Value As Single)
            ' Must stay above InitialValue, with the same handling as InitialValue: rejection
            ' sends a message, acceptance restarts the scan at Min.
            If Value > intRange.Min Then
                intRange.Max = Value
                UpdateValues()
            Else
                RaiseSendMessage(Me, New garviTor.MessageEventArgs("End Value must greater than Initial Value", garviTor.MessageEventArgs.EMessageType.EError))
            End If
        End Set
    End Property

    Public Property TypeOfStep() As TypeOfIncrement
        Get
            Return StepT
        End Get
        Set(ByVal Value As TypeOfIncrement)
            ' intStep means a linear width in one mode and decades in the other, so switching
            ' recomputes it and restarts the scan.
            If StepT <> Value Then
                StepT = Value
                UpdateValues()
            End If
        End Set
    End Property
#End Region
#End Region

#Region "Module Methods"

#Region "Internal Methods"

    ''' <summary>
    ''' Returns Max once the current value has reached it. Otherwise the result may exceed Max, and
    ''' callers compare it against the limit.
    ''' </summary>
    Private Function NextLogValue() As Single
        If internalValue >= intRange.Max Then
            Return intRange.Max
        End If
        Try
            ' Needs a positive value: Log10 of 0 gives -Infinity and of a negative number NaN.
            ' Example: Min 1, Max 1000 and 3 points step 1, 10, 100, 1000.
            Return 10 ^ (Math.Log10(Value) + intStep)
        Catch ex As Exception
            Return intRange.Max
        End Try
    End Function

    ''' <summary>
    ''' Returns Min once the current value has reached it. Otherwise the result may drop below Min.
    ''' </summary>
    Private Function PreviousLogValue() As Single
        If internalValue <= intRange.Min Then
            Return intRange.Min
        End If
        Try
            Return 10 ^ (Math.Log10(Value) - intStep)
        Catch ex As Exception
            Return intRange.Max
        End Try
    End Function

    ''' <summary>
    ''' Calculates the next value 
    ''' </summary>
    ''' <param name="v">With the next value to be applied, set the value to zero to finalize scanning.</param>
    ''' <returns>True if there's no limitations found
    ''' FALSE if the next value is over the limits</returns>
    ''' <remarks>
    ''' All extended classes must override to calculate the next value to be applied to Response
    ''' The properties .InitialValue .FinalValue & .Steps .TypeOfStep parametrizes this Method
    ''' Please override 
    ''' </remarks>
    Protected Overrides Function CalcNextValue(ByRef v As Single) As Boolean
        ' On overshoot every run type returns False. RunAndReStart wraps to Min, GoAndCome clears
        ' blnGo and holds at Max, and RunToTheEnd holds at Max. Any other run type or step type
        ' falls through and returns False, a Boolean function's default.
        If StepT = TypeOfIncrement.Linear Then
            Return MyBase.CalcNextValue(v)
        End If
        If StepT = TypeOfIncrement.Exponential Then
            Dim tmpv As Single = NextLogValue()
            If intRunType = BarrierRunTypes.BRunAndReStart Then
                If tmpv > intRange.Max Then
                    v = intRange.Min
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            ElseIf intRunType = BarrierRunTypes.BRunGoAndCome Then
                If tmpv > intRange.Max Then
                    blnGo = False
                    v = intRange.Max
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            ElseIf intRunType = BarrierRunTypes.BRunToTheEnd Then
                If tmpv > intRange.Max Then
                    v = intRange.Max
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            End If
        Else
            Debugger.Break()
        End If
    End Function

    ''' <summary>
    ''' Calculates the previous value 
    ''' </summary>
    ''' <param name="v">With the next value to be applied, set the value to zero to finalize scanning.</param>
    ''' <returns>True if there's no limitations found
    ''' FALSE if the next value is over the limits</returns>
    ''' <remarks>
    ''' All extended classes must override to calculate the next value to be applied to Response
    ''' The properties .InitialValue .FinalValue & .Steps .TypeOfStep params this Method
    ''' Please override 
    ''' </remarks>
    Protected Overrides Function CalcPreviousValue(ByRef v As Single) As Boolean
        ' Unlike CalcNextValue, every non-linear step type is handled here as exponential.
        If StepT = TypeOfIncrement.Linear Then
            Return MyBase.CalcPreviousValue(v)
        Else
            Dim tmpv As Single = PreviousLogValue()
            ' On undershoot every run type returns False. RunAndReStart wraps to Max, GoAndCome
            ' sets blnGo and holds at Min, and RunToTheEnd holds at Min. Unknown run types also
            ' return False.
            If intRunType = BarrierRunTypes.BRunAndReStart Then
                If tmpv < intRange.Min Then
                    v = intRange.Max
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            ElseIf intRunType = BarrierRunTypes.BRunGoAndCome Then
                If tmpv < intRange.Min Then
                    blnGo = True
                    v = intRange.Min
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            ElseIf intRunType = BarrierRunTypes.BRunToTheEnd Then
                If tmpv < intRange.Min Then
                    v = intRange.Min
                    Return False
                Else
                    v = tmpv
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Recalculates the step and restarts the value 
    ''' </summary>
    ''' <remarks>
    ''' All extended classes must override to calculate the next value to be applied to Response
    ''' The properties .InitialValue .FinalValue & .Steps .TypeOfStep parametrizes this Method
    ''' Please override 
    ''' </remarks>
    Protected Overrides Sub UpdateValues()
        If StepT = TypeOfIncrement.Linear Then
            intStep = intRange.dx / intNOfPoints
        ElseIf StepT = TypeOfIncrement.Exponential Then
            ' Step in decades per point. Example: Min 1, Max 1000 and 3 points give (3 - 0) / 3 =
            ' 1. A Min of 0 or below makes this -Infinity or NaN.
            intStep = (Math.Log10(intRange.Max) - Math.Log10(intRange.Min)) / intNOfPoints
        Else
            Debugger.Break()
        End If
        ' The scan restarts at Min, and DataChanged fires only if the value actually moved.
        If internalValue <> intRange.Min Then
            internalValue = intRange.Min
            RaiseDataChanged(Me, New EventArgs)
        End If
    End Sub

    Public Enum TypeOfIncrement
        Linear
        Exponential
        Logarthmic = Exponential
    End Enum

#End Region


#End Region

End Class
