''' <summary>
''' Holds a numeric range with a minimum allowed width and tells listeners when it changes. The Max
''' and Min setters accept a value that keeps the width at least MinimalDiference, slide the other
''' limit to keep that width when ShiftLimitsOnOverLap is set, or otherwise ignore the value. Each
''' accepted change clears blnIsCalculated so derived classes recompute their cached mapping.
''' Reset(A, B) sorts its arguments, while Reset(RangeF) and Range take the limits as given.
''' </summary>
Public MustInherit Class ScaleBase
    Implements IMidRange.IScaleBasic, IMidRange.IScaleEvent


#Region "Module VARIABLES"

    Protected intMax As Single
    Protected intMin As Single
    Protected intMinimalDiference As Single
    Protected blnIsCalculated As Boolean
    Protected blnShiftLimitsOnOverLap As Boolean = False
    Public Event DataChange(ByVal sender As Object, ByVal e As IMidRange.ScaleEventArgs) Implements IMidRange.IScaleEvent.DataChanged
#End Region


#Region "Module INIT/TERM"
    Public Sub New()
        intMax = 1
        intMin = 0
        intMinimalDiference = 0.1
    End Sub
#End Region

#Region "Module PROPERTIES"
    Public Property MinimalDiference() As Single
        Get
            Return intMinimalDiference
        End Get
        Set(ByVal Value As Single)
            ' Zero or negative widths are ignored and the previous width stays.
            If Value > 0 Then
                intMinimalDiference = Value
            End If
        End Set
    End Property

    Public Property ShiftLimitsOnOverLap() As Boolean
        Get
            Return blnShiftLimitsOnOverLap
        End Get
        Set(ByVal Value As Boolean)
            blnShiftLimitsOnOverLap = Value
        End Set
    End Property

    Public Overridable Property Max() As Single Implements IMidRange.IScaleBasic.Max
        Get
            Return intMax
        End Get
        Set(ByVal Value As Single)
            ' Example with Min 0 and width 0.1: Max 0.3 is accepted; Max 0.05 is kept only when
            ' shifting is on, which then moves Min to -0.05.
            If Value >= intMin + intMinimalDiference Then
                ' Value is Valid, Go ahead
                intMax = Value
                blnIsCalculated = False
            ElseIf blnShiftLimitsOnOverLap Then
                ' Value is lower than my range Min value
                ' Max  is lower than my Actual Min Value
                ' we must shift my range top left horizontally
                intMax = Value
                intMin = intMax - intMinimalDiference
                blnIsCalculated = False
                ' Of this setter's branches, only the shift branch raises DataChange.
                RaiseEvent DataChange(Me, New IMidRange.ScaleEventArgs(IMidRange.ScaleEnum.eInternalData))
            Else
                ' we might output the message that the new Max
                ' value is lower than the Actual Range.Min Value
                ' the new Max value is rejected
            End If
        End Set
    End Property

    Public Overridable Property Min() As Single Implements IMidRange.IScaleBasic.Min
        Get
            Return intMin
        End Get
        Set(ByVal Value As Single)
            ' Setting the current value again does nothing; any other value raises DataChange
            ' below, whichever branch runs.
            If intMin <> Value Then
                If Value <= intMax - intMinimalDiference Then
                    ' Value is Valid, Go ahead
                    intMin = Value
                    blnIsCalculated = False
                ElseIf blnShiftLimitsOnOverLap Then
                    ' Value is Over 
                    intMin = Value
                    intMax = intMin + intMinimalDiference
                    blnIsCalculated = False
                Else
                    ' the new value is rejected
                End If
                RaiseEvent DataChange(Me, New IMidRange.ScaleEventArgs(IMidRange.ScaleEnum.eInternalData))
            End If
        End Set
    End Property

    Public Property Range() As CYSANEX.Math.RangeF
        Get
            ' RangeF is built with the maximum first, then the minimum.
            Return New CYSANEX.Math.RangeF(intMax, intMin)
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            intMax = Value.Max
            intMin = Value.Min
            blnIsCalculated = False
            RaiseEvent DataChange(Me, New IMidRange.ScaleEventArgs(IMidRange.ScaleEnum.eInternalData))
        End Set
    End Property
#End Region

#Region "Module METHODS"

    Public Overridable Overloads Sub Reset(ByVal A As Single, ByVal B As Single)
        ' Assign orders the pair, so Reset(20, 10) and Reset(10, 20) give the same range.
        Assign(A, B)
        blnIsCalculated = False
        RaiseEvent DataChange(Me, New IMidRange.ScaleEventArgs(IMidRange.ScaleEnum.eInternalData))
    End Sub

    ''' <summary>
    ''' Unlike the other Reset, this one raises no DataChange and does not reorder the limits.
    ''' </summary>
    Public Overridable Overloads Sub Reset(ByVal NewRange As CYSANEX.Math.RangeF)
        intMax = NewRange.Max
        intMin = NewRange.Min
        blnIsCalculated = False
    End Sub

    Protected Shared Sub Swap(ByRef A As Single, ByRef B As Single)
        Dim C As Single
        C = A
        A = B
        B = C
    End Sub

    Protected Sub Assign(ByVal A As Single, ByVal B As Single)
        If A > B Then
            intMax = A
            intMin = B
        Else
            intMax = B
            intMin = A
        End If
    End Sub

    ''' <summary>
    ''' Lets derived classes raise DataChange, since a VB event can only be raised from the class
    ''' that declares it.
    ''' </summary>
    Protected Sub OnDataChange(ByVal sender As Object, ByVal e As IMidRange.ScaleEventArgs)
        RaiseEvent DataChange(sender, e)
    End Sub
#End Region

End Class
