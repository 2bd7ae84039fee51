' Holds the drawing state shared by chart axes: the caption and unit labels, the axis and tick
' pens, the label font and the brushes, all colored from a BVSystemColors table, plus the frame
' borders and the flags for auto scaling and limit adjustment. Subclasses supply the geometry, the
' drawing and the unscaled transforms. This base fits the linear mapping from value to screen in
' CalcValues and tracks the extremes in StorageMax, clearing blnIsCalculated so the next draw
' recalculates. Messages go out through MessageManager.
Imports MidRange
Imports System.Drawing
Imports System.Windows.Forms
Imports garviTor
Imports IMidRange

Public MustInherit Class FrameAxisBase
    Inherits ScaleBasic
    Implements IMidRange.IUnScaledCalc


#Region " Private Class Variables "

    '******************************************************************
    ' Private class variables defined in implementation obj
    '******************************************************************
    Protected intAutoAdjustLimits As Boolean = False
    ''' <summary>
    ''' Auto scale is on by default, while the automatic adjustment of limits toward zero is off.
    ''' </summary>
    Protected intAutoScale As Boolean = True
    Protected intAxisLabel As VisorLabel
    Protected intAxisLabelUnit As VisorLabel
    Protected PenAxis As Pen
    Protected PenSubAxis As Pen
    Protected intFont As Font
    Protected SubAxisBrush As SolidBrush
    Protected drawBrush As Brush
    Protected BVArrayColor As BVSystemColors

    '******************************************************************
    ' Private class variables defined in calling obj
    '******************************************************************
    Protected ExtChange As Boolean
    Protected intUseExtScalePorcentual As Boolean = True
    Protected intAxisType As EAxisType

    ''' <summary>
    ''' Screen and data rectangles plus label space and borders; subclasses derive the screen
    ''' extents from it.
    ''' </summary>
    Protected intBorders As FrameBorders
#End Region

#Region "Abstract Declarations"
    ''' <summary>
    ''' Subclasses lay out ticks for externally supplied limits using the scale already in place.
    ''' </summary>
    Protected MustOverride Sub CalcValuesFromExternal(ByVal MinTmp As Single, ByVal MaxTmp As Single)
    Public MustOverride Property FrameBorders() As FrameBorders
    Public MustOverride Property ScreenRectangle() As Rectangle
    Public MustOverride ReadOnly Property DataRectangle() As Rectangle
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
    Public MustOverride Function UCalcS(ByVal s As Double) As Double Implements IMidRange.IUnScaledCalc.UCalcS
    Public MustOverride Function UInvCalcS(ByVal s As Double) As Double Implements IMidRange.IUnScaledCalc.UInvCalcS
#End Region
    ''' <summary>
    ''' The starting borders are a square ScreenDY on each side at the origin, marked as not
    ''' displaced so the extents are local.
    ''' </summary>
    Public Sub New(ByVal ArrayColors As BVSystemColors)
        intAxisLabel = New VisorLabel("x")
        intAxisLabelUnit = New VisorLabel("[-]")
        ' The unit label starts hidden; the caption uses a bold 12-point font and the tick labels
        ' a 10-point font.
        intAxisLabelUnit.Visible = False
        intAxisLabel.Font = New Font("Arial", 12, FontStyle.Bold)
        intBorders = New FrameBorders(New Rectangle(0, 0, CInt(ScreenDY), CInt(ScreenDY)))
        intBorders.IsDesplaced = False

        BVArrayColor = ArrayColors
        PenAxis = New Pen(BVArrayColor.SisColor(BV2DColors.AxisColor))
        PenSubAxis = New Pen(BVArrayColor.SisColor(BV2DColors.SubAxisColor))
        intFont = New Font("Arial", 10)
        drawBrush = New SolidBrush(BVArrayColor.SisColor(BV2DColors.AxisColor))
        SubAxisBrush = New SolidBrush(BVArrayColor.SisColor(BV2DColors.SubAxisColor))
        intAxisLabel.ForeColor = BVArrayColor.SisColor(BV2DColors.LabelColor)
        intAxisLabelUnit.ForeColor = BVArrayColor.SisColor(BV2DColors.LabelColor)
        ' Tick lines are dotted, while the zero line drawn with PenAxis stays solid.
        PenSubAxis.DashStyle = Drawing2D.DashStyle.Dot
    End Sub

#Region " Public Properties "
    ''' <summary>
    ''' Read-only view of the base engine state, which subclasses advance when the geometry changes.
    ''' </summary>
    Overloads ReadOnly Property EngineState() As LocalEngineState
        Get
            Return intEngineState
        End Get
    End Property
    Overridable Property AutoScale() As Boolean
        Get
            Return intAutoScale
        End Get
        Set(ByVal Value As Boolean)
            intAutoScale = Value
            ' Enabling auto scale recalculates at once; disabling it only stores the flag.
            If intAutoScale Then Me.CalcInternalValues()
        End Set
    End Property

    Public Property UsedFont() As Font
        Get
            Return intFont
        End Get
        Set(ByVal Value As Font)
            ' A Nothing value is ignored here and in UsedPen, so the previous font or pen stays in
            ' use.
            If Not Value Is Nothing Then intFont = Value
        End Set
    End Property
    Public Property UsedPen() As Pen
        Get
            Return PenAxis
        End Get
        Set(ByVal Value As Pen)
            If Not Value Is Nothing Then PenAxis = Value
        End Set
    End Property

    '******************************************************************
    ' Show label Property
    '******************************************************************
    Overridable Property LabelIsVisible() As Boolean
        Get
            Return intAxisLabel.Visible
        End Get
        Set(ByVal Value As Boolean)
            intAxisLabel.Visible = Value
        End Set
    End Property
    '******************************************************************
    ' Show units Property
    '******************************************************************
    Overridable Property UnitsVisible() As Boolean
        Get
            Return intAxisLabelUnit.Visible
        End Get
        Set(ByVal Value As Boolean)
            intAxisLabelUnit.Visible = Value
        End Set
    End Property
    '******************************************************************
    ' Use Label Property
    '******************************************************************
    Overridable Sub UseDefaultLabels()
        intAxisLabel.Text = "x"
    End Sub

    Overridable Property AxisLabel() As String
        Get
            Return intAxisLabel.Text
        End Get
        Set(ByVal Value As String)
            intAxisLabel.Text = Value
        End Set
    End Property
    Overridable Property AxisUnit() As String
        Get
            Return intAxisLabelUnit.Text
        End Get
        Set(ByVal Value As String)
            intAxisLabelUnit.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Enables the widening of limits toward zero in FrameAxisXY.CalcLinearValues; changing it does
    ''' not trigger a recalculation by itself.
    ''' </summary>
    Overridable Property AutoAdjustScale() As Boolean
        Get
            Return intAutoAdjustLimits
        End Get
        Set(ByVal Value As Boolean)
            intAutoAdjustLimits = Value
        End Set
    End Property

    Overridable Property ArrayOfColor() As BVSystemColors
        Get
            Return BVArrayColor
        End Get
        Set(ByVal Value As BVSystemColors)
            ' Recolors the existing pens, labels and brushes in place instead of replacing them,
            ' so a pen already returned by UsedPen also picks up the new color.
            BVArrayColor = Value
            PenAxis.Color = BVArrayColor.SisColor(BV2DColors.AxisColor)
            PenSubAxis.Color = BVArrayColor.SisColor(BV2DColors.SubAxisColor)
            intAxisLabel.ForeColor = BVArrayColor.SisColor(BV2DColors.LabelColor)
            intAxisLabelUnit.ForeColor = BVArrayColor.SisColor(BV2DColors.LabelColor)
            ' The draw brush is declared as Brush, so it is cast before its color is set.
            If TypeOf drawBrush Is SolidBrush Then CType(drawBrush, SolidBrush).Color = BVArrayColor.SisColor(BV2DColors.AxisColor)
            If TypeOf SubAxisBrush Is SolidBrush Then SubAxisBrush.Color = BVArrayColor.SisColor(BV2DColors.SubAxisColor)
        End Set
    End Property

    '******************************************************************
    ' Axis type
    '******************************************************************
    Property AxisType() As Integer
        Get
            ' Always reports 0 and ignores assignments.
            Return 0
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property
#End Region
    '******************************************************************
    ' Base Public Routines
    '******************************************************************

    '******************************************************************
    ' Calc the values
    '******************************************************************
    Protected Sub CalcValues(ByVal MinTmp As Single, ByVal MaxTmp As Single)
        ' Screen = PEscale * value + POriginOrdinate, so MinTmp lands on intScreenMin, MaxTmp
        ' lands on intScreenMax, and POriginOrdinate is the screen position of value 0. Example:
        ' limits 0..10 over screen 50..550 give PEscale 50 and origin 50, so 4 maps to 250. Equal
        ' limits would divide by zero, so a unit scale is used instead, with the value mid-screen.
        If MaxTmp = MinTmp Then
            PEscale = 1
            POriginOrdinate = 0.5F * (intScreenMin + intScreenMax) - MaxTmp
        Else
            PEscale = (intScreenMax - intScreenMin) / (MaxTmp - MinTmp)
            POriginOrdinate = (MaxTmp * intScreenMin - MinTmp * intScreenMax) / (MaxTmp - MinTmp)
        End If
        ' Only the scale is fitted here; the tick layout is left to callers.
        blnIsCalculated = True
    End Sub


    '******************************************************************
    ' Tell me when to calculate
    '******************************************************************
    Function StorageMax(ByRef intFx As Single) As Boolean
        ' Records a new extreme: the old value moves to the second slot and the calculated flag is
        ' cleared so the next draw refits. Example: with max 10 and min 0, a value of 12 makes max
        ' 12 and second max 10. The result is True when either limit grew, otherwise False.
        If intMax < intFx Then
            intSecondMaxValue = intMax
            intMax = intFx
            StorageMax = True
            blnIsCalculated = False
        End If
        If intMin > intFx Then
            intSecondMinValue = intMin
            intMin = intFx
            StorageMax = True
            blnIsCalculated = False
        End If
    End Function
    '******************************************************************
    ' Procedure para echar los mensajes
    '******************************************************************
    Protected Overridable Sub RaiseSendMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        ' Every message, such as the linear-only warning from AxisType, goes through the shared
        ' MessageManager.
        MessageManager.Send(sender, e)
    End Sub
End Class
