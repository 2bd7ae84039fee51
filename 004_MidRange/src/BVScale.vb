' Tracks the running maximum and minimum of values fed in one at a time, widening the bounds
' whenever a value falls outside them. Plain Single values, the real and imaginary parts of a
' complex value, the results of Module or Modulo, and phase angles all update the same intMax and
' intMin pair, so one scale should be fed one kind of quantity. Each widening copies the old bound
' into the matching second-value field, clears blnIsCalculated so derived scale values are
' recomputed, and raises DataChanged. Every store then advances the engine state through
' UpdateRangeState, whether or not a bound moved.
Imports CYSANEX.Math
Imports System.Drawing
Imports IMidRange
Imports garviTor

Public Class BVScale
    Inherits ScaleBasic
    Implements IScaleStorage
    Implements ICloneable

    ''' <summary>
    ''' Raised once for each bound that moves, tagged EMax or EMin. The complex StorageMax can raise
    ''' EMax, or EMin, twice for one value when both parts widen the same bound.
    ''' </summary>
    Public Event DataChanged(ByVal sender As Object, ByVal e As ScaleEventArgs)

#Region "Single Input Value Storage"

    ''' <summary>
    ''' Returns True when either bound moved, and one value can move both when it is above intMax
    ''' and below intMin. With bounds 0 to 10, storing 12 sets intSecondMaxValue to 10 and intMax to
    ''' 12 and returns True. Storing 5 changes nothing and returns False.
    ''' </summary>
    Public Function StorageMax(ByVal Value As Single) As Boolean Implements IScaleStorage.StorageMax

        If intMax < Value Then
            intSecondMaxValue = intMax
            intMax = Value
            StorageMax = True
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > Value Then
            intSecondMinValue = intMin
            intMin = Value
            StorageMax = True
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
            blnIsCalculated = False
        End If

        UpdateRangeState()

    End Function

    ''' <summary>
    ''' Only EScreenReady becomes EReady. Every other state, EReady included, becomes ERangeReady.
    ''' </summary>
    Protected Sub UpdateRangeState()
        If intEngineState = LocalEngineState.EScreenReady Then
            intEngineState = LocalEngineState.EReady
        Else
            intEngineState = LocalEngineState.ERangeReady
        End If
    End Sub

    ''' <summary>
    ''' The real part and then the imaginary part are compared against each bound, so 5+10j
    ''' raises the maximum to 10. Returns True if either bound changed.
    ''' </summary>
    Public Function StorageMax(ByVal Value As ComplexUndefinied) As Boolean Implements IScaleStorage.StorageMax

        StorageMax = False

        'Check Real Part.

        If intMax < Value.Real Then
            intSecondMaxValue = intMax
            intMax = CSng(Value.Real)
            blnIsCalculated = False
            StorageMax = True
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If
        ' Compares against the bound the real part may just have raised. From a max of 0, the
        ' value 5+10j first sets intMax to 5, then intSecondMaxValue to 5 and intMax to 10,
        ' raising EMax twice.
        If intMax < Value.Imaginary Then
            intSecondMaxValue = intMax
            intMax = CSng(Value.Imaginary)
            blnIsCalculated = False
            StorageMax = True
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > Value.Real Then
            intSecondMinValue = intMin
            intMin = CSng(Value.Real)
            blnIsCalculated = False
            StorageMax = True
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If
        If intMin > Value.Imaginary Then
            intSecondMinValue = intMin
            intMin = CSng(Value.Imaginary)
            blnIsCalculated = False
            StorageMax = True
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If

        UpdateRangeState()

    End Function

    ''' <summary>
    ''' Reduces the complex value to one Single through Module before comparing, so the comparison
    ''' and the stored bound use the same value. Unlike StorageMax, it returns nothing.
    ''' </summary>
    Sub StorageMaxModule(ByVal Value As ComplexBinomical)
        Dim pData As Single

        pData = CSng([Module](Value))

        If intMax < pData Then
            intSecondMaxValue = intMax
            intMax = pData
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > pData Then
            intSecondMinValue = intMin
            intMin = pData
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If

        UpdateRangeState()

    End Sub

    ''' <summary>
    ''' Same update rule as the ComplexBinomical overload, but reads the Module property and narrows
    ''' it only when storing.
    ''' </summary>
    Sub StorageMaxModule(ByVal Value As ComplexUndefinied)

        If intMax < Value.Module Then
            intSecondMaxValue = intMax
            intMax = CSng(Value.Module)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > Value.Module Then
            intSecondMinValue = intMin
            intMin = CSng(Value.Module)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If

        UpdateRangeState()

    End Sub

    Sub StorageMaxModule(ByVal Value As ComplexPolar)

        If intMax < Value.Modulo Then
            intSecondMaxValue = intMax
            intMax = CSng(Value.Modulo)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > Value.Modulo Then
            intSecondMinValue = intMin
            intMin = CSng(Value.Modulo)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))

        End If

        UpdateRangeState()

    End Sub

#End Region

#Region "Phases"

    ''' <summary>
    ''' Angles share intMax and intMin with the magnitude methods, so storing phases and magnitudes
    ''' on one scale merges them into a single range.
    ''' </summary>
    Sub StorageMaxFase(ByVal Value As ComplexPolar)

        If intMax < Value.Angulo Then
            intSecondMaxValue = intMax
            intMax = CSng(Value.Angulo)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > Value.Angulo Then
            intSecondMinValue = intMin
            intMin = CSng(Value.Angulo)
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If

        UpdateRangeState()

    End Sub

    Sub StorageMaxFase(ByVal Value As ComplexBinomical)
        Dim pData As Single

        ' The bounds take the angle in whatever unit Angle returns for the False flag.
        pData = CSng(Angle(Value, False))

        If intMax < pData Then
            intSecondMaxValue = intMax
            intMax = pData
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMax))
        End If

        If intMin > pData Then
            intSecondMinValue = intMin
            intMin = pData
            blnIsCalculated = False
            RaiseEvent DataChanged(Me, New ScaleEventArgs(ScaleEnum.EMin))
        End If

        UpdateRangeState()

    End Sub

#End Region

    ''' <summary>
    ''' Only Max, Min, ScreenMax and ScreenMin are passed to the copy through Reset, not the
    ''' second-max and second-min values. Handlers attached to DataChanged on this instance are not
    ''' attached to the new object.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone

        Dim A As BVScale

        A = New BVScale
        A.Reset(Max, Min, ScreenMax, ScreenMin)
        Clone = A

    End Function

End Class
