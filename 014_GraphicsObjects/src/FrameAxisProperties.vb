''' <summary>
''' Exposes an axis frame's settings to a property grid, passing each get and set to the wrapped
''' FrameAxisXY and asking the VisorBase to repaint after a real change. It has the same members as
''' the complex-axis wrapper, plus AxisType and AngleType. AngleType reaches the frame only when
''' that frame is actually a FrameAxisXYFull. For any other frame, reads return EAngleType.Null and
''' writes are dropped silently. The constructor stores the frame, visor and description, and every
''' property afterwards works through those stored references.
''' </summary>
Public Class FrameAxisProperties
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
            ' Comparing first means an unchanged value neither touches the frame nor triggers a
            ' repaint.
            If intFrame.AutoScale <> Value Then
                intFrame.AutoScale = Value
                intVisor.Refresh()
            End If

        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Overridable Property AxisType() As garviTor.EAxisType
        Get
            Return intFrame.AxisType
        End Get
        Set(ByVal Value As garviTor.EAxisType)
            If intFrame.AxisType <> Value Then
                intFrame.AxisType = Value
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
            ' This uses Visual Basic string comparison, under which Nothing and an empty string
            ' count as equal, so switching between them causes no write and no repaint.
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
            If Not intFrame.Range.Equals(Value) Then
                intFrame.Range = Value
                intVisor.Refresh()
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Scale")> _
    Property AngleType() As CYSANEX.Math.EAngleType
        Get
            If TypeOf intFrame Is FrameAxisXYFull Then
                Return CType(intFrame, FrameAxisXYFull).AngleType
            End If
            ' Null is what a plain FrameAxisXY reports here, because it has no angle setting.
            Return CYSANEX.Math.EAngleType.Null
        End Get
        Set(ByVal Value As CYSANEX.Math.EAngleType)
            If TypeOf intFrame Is FrameAxisXYFull Then
                ' Like the other setters, this one compares with the old value and asks
                ' the viewer to repaint.
                If CType(intFrame, FrameAxisXYFull).AngleType <> Value Then
                    CType(intFrame, FrameAxisXYFull).AngleType = Value
                    intVisor.Refresh()
                End If
            End If
        End Set
    End Property

End Class
