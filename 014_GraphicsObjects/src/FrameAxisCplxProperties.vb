''' <summary>
''' Exposes one axis frame's settings to a property grid, with the groups set by the Category
''' attributes, and keeps the view in step with those settings. Each editable property reads
''' straight from the wrapped FrameAxisXY. On set, it writes through to the frame and then calls
''' Refresh on the VisorBase, so the frame owns the state and this object only forwards it. The
''' frame and visor given to the constructor must both be set before any property is used, because
''' every getter and setter dereferences them. Description is fixed at construction.
''' </summary>
Public Class FrameAxisCplxProperties
    Protected intFrame As FrameAxisXY
    Protected intVisor As VisorBase
    Protected intDescription As String

    Public Sub New(ByVal frmAxs As FrameAxisXY, ByVal Visor As VisorBase, ByVal Description As String)
        intDescription = Description
        intFrame = frmAxs
        intVisor = Visor
    End Sub

    <System.ComponentModel.Category("Description")> _
    Public ReadOnly Property Description() As String
        Get
            Return intDescription
        End Get
    End Property

    <System.ComponentModel.Category("Behaviour")> _
    Overridable Property AutoScale() As Boolean
        Get
            Return intFrame.AutoScale
        End Get
        Set(ByVal Value As Boolean)
            ' The value is written only when it differs, so setting the same value again from the
            ' grid causes no write and no repaint.
            If intFrame.AutoScale <> Value Then
                intFrame.AutoScale = Value
                intVisor.Refresh()
            End If

        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Overridable Property UnitIsVisible() As Boolean
        Get
            Return intFrame.UnitsVisible
        End Get
        Set(ByVal Value As Boolean)
            If intFrame.UnitsVisible <> Value Then
                intFrame.UnitsVisible = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Overridable Property LabelIsVisible() As Boolean
        Get
            Return intFrame.LabelIsVisible
        End Get
        Set(ByVal Value As Boolean)
            If intFrame.LabelIsVisible <> Value Then
                intFrame.LabelIsVisible = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Overridable Property AxisLabel() As String
        Get
            Return intFrame.AxisLabel
        End Get
        Set(ByVal Value As String)
            If intFrame.AxisLabel <> Value Then
                intFrame.AxisLabel = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Overridable Property AxisUnit() As String
        Get
            Return intFrame.AxisUnit
        End Get
        Set(ByVal Value As String)
            If intFrame.AxisUnit <> Value Then
                intFrame.AxisUnit = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Scale")> _
    Overridable Property Range() As CYSANEX.Math.RangeF
        Get
            Return intFrame.Range
        End Get
        Set(ByVal Value As CYSANEX.Math.RangeF)
            ' RangeF is compared with Equals rather than an operator, so a repaint happens only
            ' when Equals reports a different range.
            If Not intFrame.Range.Equals(Value) Then
                intFrame.Range = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

End Class
