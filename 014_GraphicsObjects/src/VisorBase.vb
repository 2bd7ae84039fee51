' Abstract base for a viewer that renders into an off-screen bitmap and shows the result through a
' Windows Forms host control. Each constructor first assigns RenderControl, which moves the mouse,
' paint and resize handlers onto the control and calls DoResize. It then calls Initialize, which
' sizes the bitmap, its Graphics and the borders to that control. So on that first DoResize call,
' intBmp, intGraph and intGraphics are still Nothing. Derived classes supply coordinate mapping,
' zoom, pan, cursor movement and Redraw. This base marshals Refresh onto the control's thread and
' keeps a single selection among instances through the shared Seleccionable.Selected event.
Imports garviTor
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports MidRange
Imports IMidRange

Partial Public MustInherit Class VisorBase
    Inherits IdentificableDescribible

    Implements IVisorBase, IHideable, ISeleccionable, IUnScaledCalc, IUnScaledXYCalc

#Region "Atributos"

    ''' <summary>
    ''' Host control whose events drive this viewer. Its handlers are attached with AddHandler in
    ''' the RenderControl setter rather than by Handles clauses, so replace it only through that
    ''' property.
    ''' </summary>
    Protected WithEvents intRenderCtl As Control
    ''' <summary>
    ''' Starts as Error; nothing shown here changes it.
    ''' </summary>
    Protected EngineState As EEngineState = EEngineState.Error
    ''' <summary>
    ''' Per-instance selection flag. The Selected event it relays through is shared, so every
    ''' instance hears every other instance's selection.
    ''' </summary>
    Protected intSelectObj As Seleccionable = New Seleccionable

    Protected intGraphics As GraphicsObjectsContainer
    ''' <summary>
    ''' Off-screen image sized to the control in Initialize; intGraph draws onto it, and Dispose
    ''' releases both.
    ''' </summary>
    Protected intBmp As Bitmap
    Protected intGraph As System.Drawing.Graphics
    Protected intResizeManaged As EResizeManaged
    Protected wasResized As Boolean
    ''' <summary>
    ''' Set to False by the AutoResize and AutoRefresh setters just before they force a Refresh.
    ''' </summary>
    Protected wasRedrawed As Boolean
    Protected intBorders As FrameBorders
    Protected intAutoRefresh As Boolean
    Protected intAutoResize As Boolean
    Protected intShow As Boolean

    ''' <summary>
    ''' Position values are PointF and are stored as given, while the Location values below are
    ''' Point and change only through Cursor1Move/Cursor2Move.
    ''' </summary>
    Protected intCursor1Pos As PointF
    Protected intCursor2Pos As PointF
    Protected intCursor1Loc As Point
    Protected intCursor2Loc As Point

    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IMouseEventsBase.MouseDown
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IMouseEventsBase.MouseMove
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IMouseEventsBase.MouseUp
    Public Event DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDataChangeEvent.DataChanged
    Public Event ScaleChange(ByVal sender As Object, ByVal e As System.EventArgs) Implements IVisorEvents.ScaleChange
    Public Event Selected(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Lets Refresh pass itself to Control.Invoke when it is called from a thread other than the
    ''' control's.
    ''' </summary>
    Private Delegate Sub simpleDelegate()
    Private DelPtr As simpleDelegate
    ''' <summary>
    ''' While True, Refresh skips repainting the control.
    ''' </summary>
    Protected isBusy As Boolean

    ''' <summary>
    ''' While True, Refresh returns at once, which also mutes the refreshes that the AutoResize and
    ''' AutoRefresh setters trigger.
    ''' </summary>
    Protected intDisableRefresh As Boolean

#End Region

#Region "Métodos abstractos y MustOverride"

    ''' <summary>
    ''' Called by the Cursor1Location setter, so intCursor1Loc changes only if the override assigns
    ''' it.
    ''' </summary>
    Protected MustOverride Sub Cursor1Move(ByVal Loc As Point)
    Protected MustOverride Sub Cursor2Move(ByVal Loc As Point)

    Public MustOverride ReadOnly Property DataRectangle() As Rectangle Implements IVisorBase.DataRectangle

    Public Overloads MustOverride Property ScreenRectangle() As Rectangle Implements IVisorBase.ScreenRectangle

    ''' <summary>
    ''' Attached to the render control's events, so sender is that control, not this viewer.
    ''' </summary>
    Protected MustOverride Sub OnMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Protected MustOverride Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Protected MustOverride Sub OnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' Runs from the RenderControl setter and from the AutoResize and AutoRefresh setters when they
    ''' are set to True.
    ''' </summary>
    Protected MustOverride Sub DoResize()
    Protected MustOverride Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs)

    Public MustOverride Function Coordinate(ByVal p As System.Drawing.PointF) As System.Drawing.PointF Implements IVisorCoordinates.Coordinate
    Public MustOverride Function Coordinate(ByVal x As Single, ByVal y As Single) As System.Drawing.PointF Implements IVisorCoordinates.Coordinate
    Public MustOverride Function XCoordinate(ByVal s As Single) As Single Implements IVisorCoordinates.XCoordinate
    Public MustOverride Function YCoordinate(ByVal s As Single) As Single Implements IVisorCoordinates.YCoordinate
    Public MustOverride ReadOnly Property XIsLogaritmic() As Boolean Implements IVisorCoordinates.XIsLogaritmic
    Public MustOverride ReadOnly Property YIsLogaritmic() As Boolean Implements IVisorCoordinates.YIsLogaritmic

    Public MustOverride Overloads Sub Zoom(ByVal Back As EZoomType) Implements IVisorBase.Zoom
    Public MustOverride Overloads Sub Zoom(ByVal factor As Single, ByVal Center As System.Drawing.PointF) Implements IVisorBase.Zoom
    Public MustOverride Overloads Sub Zoom(ByVal Corner1 As PointF, ByVal Corner2 As PointF) Implements IVisorBase.Zoom
    Public MustOverride Overloads Sub Zoom(ByVal Rect As RectangleF) Implements IVisorBase.Zoom

    ''' <summary>
    ''' Calc/InvCalc and the X/Y variants come in forward and inverse pairs, and overrides must keep
    ''' each pair mutually inverse.
    ''' </summary>
    Public MustOverride Function Calc(ByVal s As Double) As Double Implements CYSANEX.Math.ICalcS.Calc
    Public MustOverride Function InvCalc(ByVal s As Double) As Double Implements CYSANEX.Math.IInvCalcS.InvCalc
    Public MustOverride Function SCalcX(ByVal s As Double) As Double
    Public MustOverride Function SInvCalcX(ByVal s As Double) As Double

    Public MustOverride Function SCalcY(ByVal s As Double) As Double
    Public MustOverride Function SInvCalcY(ByVal s As Double) As Double


    Public MustOverride Sub CopyToClippboard() Implements IVisorBase.CopyToClippboard
    Public MustOverride Function GetPreviewImage() As Image Implements IMidRange.IGetBitmapBase.GetPreviewImage
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs) Implements garviTor.IGraphicsBase.Redraw
    Public MustOverride Property Visible() As Boolean Implements IHideable.Visible
    Public MustOverride Function GetPreviewImage(ByVal ImageSize As System.Drawing.Size) As System.Drawing.Image Implements IVisorBase.GetPreviewImage

    ''' <summary>
    ''' Unscaled counterparts of the Calc family, declared as forward/inverse pairs like those
    ''' above.
    ''' </summary>
    Public MustOverride Function UCalcS(ByVal s As Double) As Double Implements IUnScaledCalc.UCalcS
    Public MustOverride Function UInvCalcS(ByVal s As Double) As Double Implements IUnScaledCalc.UInvCalcS

    Public MustOverride Function UCalcXS(ByVal s As Double) As Double Implements IUnScaledXYCalc.UCalcXS
    Public MustOverride Function UCalcYS(ByVal s As Double) As Double Implements IUnScaledXYCalc.UCalcYS

    Public MustOverride Function UInvCalcXS(ByVal s As Double) As Double Implements IUnScaledXYCalc.UInvCalcXS
    Public MustOverride Function UInvCalcYS(ByVal s As Double) As Double Implements IUnScaledXYCalc.UInvCalcYS

    ''' <summary>
    ''' Direction-based panning, with an optional percentage, or panning to a given point.
    ''' </summary>
    Public MustOverride Overloads Sub Pan(ByVal Direction As garviTor.EDirection)
    Public MustOverride Overloads Sub Pan(ByVal Direction As garviTor.EDirection, ByVal Percentage As Single)
    Public MustOverride Overloads Sub Pan(ByVal ToPoint As PointF)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Builds a viewer around a fresh default-sized Panel until the caller assigns its own control.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' A panel of its default size stands in until another RenderControl is assigned, since
        ' Initialize reads the control's Width, Height and Size.
        Me.RenderControl = New Panel
        Initialize()
        ' Seleccionable.Selected is shared, so this subscription keeps the instance reachable
        ' until Dispose removes it.
        AddHandler Seleccionable.Selected, AddressOf OnSomeSelected
    End Sub

    ''' <summary>
    ''' Wires the given control before Initialize, because Initialize sizes everything from it.
    ''' </summary>
    Public Sub New(ByVal RenderCtl As Control)
        MyBase.New()
        Me.RenderControl = RenderCtl
        Initialize()
        AddHandler Seleccionable.Selected, AddressOf OnSomeSelected
    End Sub

#End Region

    ''' <summary>
    ''' Bitmap size comes from the control's current Width and Height, and the Bitmap constructor
    ''' throws ArgumentException when either is zero.
    ''' </summary>
    Protected Overridable Sub Initialize() ' pide a intRendercontrol
        intAutoResize = True : intShow = True
        wasResized = False : wasRedrawed = False
        intAutoRefresh = True
        intBmp = New Bitmap(intRenderCtl.Width, intRenderCtl.Height)
        intBorders = New FrameBorders(New Rectangle(New Point(0, 0), intRenderCtl.Size))
        intGraph = Graphics.FromImage(intBmp)
        intGraphics = New GraphicsObjectsContainer
        wasResized = False
    End Sub

    ''' <summary>
    ''' Detaches every handler added by the RenderControl setter and the constructors, then releases
    ''' the drawing resources.
    ''' </summary>
    Public Overrides Sub Dispose()
        RemoveHandler intRenderCtl.MouseDown, AddressOf Me.OnMouseDown
        RemoveHandler intRenderCtl.MouseMove, AddressOf Me.OnMouseMove
        RemoveHandler intRenderCtl.MouseUp, AddressOf Me.OnMouseUp
        RemoveHandler intRenderCtl.Paint, AddressOf Me.Redraw
        RemoveHandler intRenderCtl.Resize, AddressOf Me.OnResize
        RemoveHandler Seleccionable.Selected, AddressOf Me.OnSomeSelected
        ' The Graphics is released before the bitmap it was created from.
        If intGraph IsNot Nothing Then intGraph.Dispose()
        If intBmp IsNot Nothing Then intBmp.Dispose()
        MyBase.Dispose()
    End Sub

#Region "Properties"

    Public Overridable Property RenderControl() As Control Implements ISharedDrwCtl.RenderControl
        Get
            Return intRenderCtl
        End Get
        Set(ByVal Value As Control)
            ' Unhooks the previous control so it stops driving this instance; the check covers the
            ' first assignment from a constructor.
            If intRenderCtl IsNot Nothing Then
                RemoveHandler intRenderCtl.MouseDown, AddressOf Me.OnMouseDown
                RemoveHandler intRenderCtl.MouseMove, AddressOf Me.OnMouseMove
                RemoveHandler intRenderCtl.MouseUp, AddressOf Me.OnMouseUp
                RemoveHandler intRenderCtl.Paint, AddressOf Me.Redraw
                RemoveHandler intRenderCtl.Resize, AddressOf Me.OnResize
            End If
            ' Assigning Nothing makes the AddHandler lines below throw NullReferenceException.
            intRenderCtl = Value
            AddHandler intRenderCtl.MouseDown, AddressOf Me.OnMouseDown
            AddHandler intRenderCtl.MouseMove, AddressOf Me.OnMouseMove
            AddHandler intRenderCtl.MouseUp, AddressOf Me.OnMouseUp
            AddHandler intRenderCtl.Paint, AddressOf Me.Redraw
            AddHandler intRenderCtl.Resize, AddressOf Me.OnResize
            ' Lets the derived class adapt its layout to the new control's size.
            DoResize()
        End Set
    End Property

    Public Overridable Property Cursor1Position() As PointF Implements ICursorPosition.Cursor1Position
        Get
            Return intCursor1Pos
        End Get
        Set(ByVal Value As PointF)
            intCursor1Pos = Value
        End Set
    End Property

    Public Overridable Property Cursor2Position() As PointF Implements ICursorPosition.Cursor2Position
        Get
            Return intCursor2Pos
        End Get
        Set(ByVal Value As PointF)
            intCursor2Pos = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored location, but the setter only asks Cursor1Move to act; reading
    ''' back the value shows whatever the override stored.
    ''' </summary>
    Public Overridable Property Cursor1Location() As Point
        Get
            Return intCursor1Loc
        End Get
        Set(ByVal Value As Point)
            Cursor1Move(Value)
        End Set
    End Property

    Public Overridable Property Cursor2Location() As Point
        Get
            Return intCursor2Loc
        End Get
        Set(ByVal Value As Point)
            Cursor2Move(Value)
        End Set
    End Property


    ''' <summary>
    ''' With no render control the setter is ignored and the value is not stored. Setting True
    ''' resizes and repaints, while setting False only stores the flag.
    ''' </summary>
    <Category("Behavior"), Browsable(False)> _
    Public Property AutoResize() As Boolean
        Get
            Return intAutoResize
        End Get
        Set(ByVal Value As Boolean)
            If intRenderCtl IsNot Nothing Then
                intAutoResize = Value
                If intAutoResize Then
                    DoResize()
                    wasRedrawed = False
                    Refresh()
                End If
            End If
        End Set
    End Property

    <Category("Behavior"), Browsable(False)> _
    Public Property AutoRefresh() As Boolean
        Get
            Return intAutoRefresh
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike AutoResize, the value is always stored. Setting True also runs DoResize
            ' before repainting.
            intAutoRefresh = Value
            If intAutoRefresh Then
                DoResize()
                wasRedrawed = False
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this directly changes only this instance's flag; other instances are cleared only
    ''' through RaiseSelected.
    ''' </summary>
    Public Property IsSelected() As Boolean Implements ISeleccionable.IsSelected
        Get
            Return intSelectObj.IsSelected
        End Get
        Set(ByVal Value As Boolean)
            intSelectObj.IsSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports False and discards assignments unless a derived class overrides it.
    ''' </summary>
    Public Overridable Property AutoScale() As Boolean Implements IVisorBase.AutoScale
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' When called from a worker thread, Invoke runs this same method synchronously on the
    ''' control's thread, where InvokeRequired is False. Control.Refresh then repaints immediately,
    ''' reaching Redraw through the Paint handler.
    ''' </summary>
    Public Overridable Overloads Sub Refresh()
        If intDisableRefresh Then Return
        If intRenderCtl.InvokeRequired Then ' para poder llamar aunque esté en un thread
            DelPtr = New simpleDelegate(AddressOf Refresh)
            intRenderCtl.Invoke(DelPtr)
        Else
            If isBusy = False Then
                intRenderCtl.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the IGraphics.Refresh member onto the overridable Refresh.
    ''' </summary>
    Private Sub Refresh1() Implements garviTor.IGraphics.Refresh
        Refresh()
    End Sub

    ''' <summary>
    ''' Maps the IVisorBase.Refresh member onto the same overridable Refresh.
    ''' </summary>
    Private Sub Refresh2() Implements IVisorBase.Refresh
        Refresh()
    End Sub

    ''' <summary>
    ''' Runs in every instance whenever any instance raises the shared Selected event. Each one
    ''' whose identity differs from sender clears its flag; for example, when B raises with sender
    ''' B, A clears and B keeps its flag.
    ''' </summary>
    Protected Overridable Sub OnSomeSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender IsNot Me Then intSelectObj.IsSelected = False
    End Sub

    Private Sub OnSomeSelected1(ByVal sender As Object, ByVal e As System.EventArgs) Implements ISeleccionable.OnSomeSelected
        OnSomeSelected(sender, e)
    End Sub

    ''' <summary>
    ''' The flag is set before the shared event fires. If sender is not Me, this instance's own
    ''' OnSomeSelected clears it again, so callers must pass Me to stay selected.
    ''' </summary>
    Protected Overridable Sub RaiseSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        intSelectObj.IsSelected = True
        Seleccionable.RaiseSelected(sender, e)
        RaiseEvent Selected(sender, e)
    End Sub

    Protected Overridable Sub RaiseScaleChange(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ScaleChange(sender, e)
    End Sub

    Protected Overridable Sub RaiseDataChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DataChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Forwards to MessageManager.Send instead of raising an event declared here.
    ''' </summary>
    Protected Overridable Sub RaiseSendMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        MessageManager.Send(sender, e)
    End Sub

    ''' <summary>
    ''' These helpers exist because Visual Basic lets only the declaring class use RaiseEvent, so
    ''' derived classes raise the base events through them.
    ''' </summary>
    Protected Overridable Sub RaiseMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseDown(sender, e)
    End Sub

    Protected Overridable Sub RaiseMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseUp(sender, e)
    End Sub

    Protected Overridable Sub RaiseMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseMove(sender, e)
    End Sub

#End Region

End Class
