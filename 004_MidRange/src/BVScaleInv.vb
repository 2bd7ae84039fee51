''' <summary>
''' Reverses the linear mapping so Min lands on ScreenMax: range 10..20 on screen 0..100 gives slope
''' -10 and origin 200, so 10 maps to 100 and 20 to 0.
''' </summary>
Public Class BVScaleInv
    Inherits BVScale

    Protected Overrides Sub CalcInternalValues()
        If Me.Max = Me.Min Then
            POriginOrdinate = Me.Max
            PEscale = -1
        Else
            PEscale = -(intScreenMax - intScreenMin) / (Me.Max - Me.Min)
            POriginOrdinate = (Me.Max * intScreenMax - Me.Min * intScreenMin) / (Me.Max - Me.Min)
        End If
        blnIsCalculated = True
    End Sub
End Class
