' Provides the base class for interactive graphic objects drawn on a host control. An object is
' wired in one of two ways. It can hook a control's mouse, key and Paint events directly, or it
' can listen to another graphic object and receive that object's re-raised mouse and key events
' instead. Dispose undoes either wiring. Derived classes supply painting, moving, location,
' cloning and the four input handlers, and Refresh repaints the host control, crossing to its
' thread when needed. The Raise helpers let a derived object forward input and lifecycle events
' with itself as sender.
Imports System.Windows.Forms
''' <summary>
''' Base class for all the graphic objects. All handles Mouse down, Up, Move and Key down events.
''' </summary>
Public MustInherit Class GraphicObjectBase
    Implements IDisposable
    Implements garviTor.IGraphics, IGraphicObject, ICloneable

    ''' <summary>
    ''' intGraphics is created in every constructor before Initialize, so overrides of Initialize
    ''' may set its pen and brush.
    ''' </summary>
    Protected intGraphics As GraphicsObjectsContainer
    Protected WithEvents RenderControl As Control
    Protected MouseOldPos As Point
    ''' <summary>
    ''' SourceObject is the object whose events this one listens to; it is kept so Dispose can
    ''' unhook them.
    ''' </summary>
    Private SourceObject As GraphicObjectBase

    Protected intSizeable As Boolean 'Can be resized.
    Protected IsMoving As Boolean 'Is actually moving under mouse.

    Protected IsResizing As garviTor.EDirection 'Is actually being resized.
    Protected intIsSelected As Boolean 'Is selected.
    Protected intIsLocked As Boolean
    Protected intVisible As Boolean
    Protected intIHaveMouse As Boolean 'Is actually under mouse.

    Public Event Selected(ByVal sender As Object, ByVal e As System.EventArgs) Implements ISelecteable.Selected
    Public Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements garviTor.IMouseEvents.MouseClick
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements garviTor.IMouseEvents.MouseDoubleClick
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements garviTor.IMouseEventsBase.MouseDown
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements garviTor.IMouseEventsBase.MouseMove
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements garviTor.IMouseEventsBase.MouseUp
    Public Event MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IGraphicObject.MouseLeave
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements garviTor.IKeyEvents.KeyDown
    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Implements garviTor.IKeyEvents.KeyPress
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements garviTor.IKeyEvents.KeyUp
    Public Event BeforeDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDeleteableEvents.BeforeDeleted 'Deleted early event.
    Public Event ObjectDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDeleteableEvents.OnDeleteObject 'Deleted late event.

    Public Sub New()
        MyBase.New()
        intGraphics = New GraphicsObjectsContainer
        Initialize()
    End Sub

    Public Sub New(ByVal Gobj As GraphicObjectBase)
        MyBase.New()

        ' This object shares the source's render control for Refresh but listens to the source's
        ' events instead of the control's. It does not hook Paint, so its input arrives only when
        ' the source raises those events.
        RenderControl = Gobj.RenderControl
        SourceObject = Gobj
        intGraphics = New GraphicsObjectsContainer
        Initialize()
        AddHandler Gobj.MouseMove, AddressOf Me.On_MouseMove
        AddHandler Gobj.MouseDown, AddressOf Me.On_MouseDown
        AddHandler Gobj.MouseUp, AddressOf Me.On_MouseUp
        AddHandler Gobj.KeyDown, AddressOf Me.On_KeyDown
    End Sub

    Public Sub New(ByVal RenderControl As Control)
        MyBase.New()
        Me.RenderControl = RenderControl
        intGraphics = New GraphicsObjectsContainer
        ' Initialize runs before the handlers are attached, so an override sees RenderControl
        ' already set but receives no input yet.
        Initialize()

        AddHandler RenderControl.MouseMove, AddressOf Me.On_MouseMove
        AddHandler RenderControl.MouseDown, AddressOf Me.On_MouseDown
        AddHandler RenderControl.MouseUp, AddressOf Me.On_MouseUp
        AddHandler RenderControl.KeyDown, AddressOf Me.On_KeyDown
        AddHandler RenderControl.Paint, AddressOf Me.Redraw
    End Sub

    Protected Overridable Sub Initialize()
        intVisible = True
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        ' Removing a handler that was never added does nothing, so the same cleanup serves both
        ' wiring styles. Clearing SourceObject makes a second Dispose skip that block.
        If RenderControl IsNot Nothing Then
            RemoveHandler RenderControl.KeyDown, AddressOf Me.On_KeyDown
            RemoveHandler RenderControl.MouseMove, AddressOf Me.On_MouseMove
            RemoveHandler RenderControl.MouseDown, AddressOf Me.On_MouseDown
            RemoveHandler RenderControl.MouseUp, AddressOf Me.On_MouseUp
            RemoveHandler RenderControl.Paint, AddressOf Me.Redraw
        End If
        If SourceObject IsNot Nothing Then
            RemoveHandler SourceObject.MouseMove, AddressOf Me.On_MouseMove
            RemoveHandler SourceObject.MouseDown, AddressOf Me.On_MouseDown
            RemoveHandler SourceObject.MouseUp, AddressOf Me.On_MouseUp
            RemoveHandler SourceObject.KeyDown, AddressOf Me.On_KeyDown
            SourceObject = Nothing
        End If
    End Sub

    Public Overridable Property IsSelected() As Boolean Implements ISelecteable.IsSelected
        Get
            Return intIsSelected
        End Get
        Set(ByVal Value As Boolean)
            intIsSelected = Value
        End Set
    End Property

    Public Overridable Property Visible() As Boolean Implements IGraphicObject.Visible
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Unchanged values return early, so only a real change triggers a repaint.
            If intVisible = Value Then Exit Property
            intVisible = Value
            Refresh()
        End Set
    End Property

    Public Overridable Property Locked() As Boolean Implements IGraphicObject.Locked
        Get
            Return intIsLocked
        End Get
        Set(ByVal Value As Boolean)
            intIsLocked = Value
        End Set
    End Property

    Public Overridable Property Sizeable() As Boolean Implements IGraphicObject.Sizeable
        Get
            Return intSizeable
        End Get
        Set(ByVal Value As Boolean)
            intSizeable = Value
        End Set
    End Property

    ''' <summary>
    ''' isBusy is protected, so a derived class can set it to hold back the repaints that Refresh
    ''' would make on the control's thread.
    ''' </summary>
    Protected isBusy As Boolean
    Private Delegate Sub simpleDelegate()
    Private DelPtr As simpleDelegate

    Public Overloads Sub Refresh() Implements garviTor.IGraphics.Refresh
        If RenderControl Is Nothing Then Exit Sub
        ' When called from another thread, Refresh sends itself to the control's thread with
        ' Invoke and waits. There InvokeRequired is False, and the repaint happens.
        If RenderControl.InvokeRequired = True Then
            DelPtr = New simpleDelegate(AddressOf Refresh)
            RenderControl.Invoke(DelPtr)
        Else
            If Not isBusy Then RenderControl.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The Raise helpers ignore their sender argument and always pass Me. That lets them be
    ''' attached as handlers that forward another object's events under this object's name.
    ''' </summary>
    Protected Sub RaiseOnMousedown(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseDown(Me, m)
    End Sub

    Protected Sub RaiseMouseMove(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseMove(Me, m)
    End Sub

    Protected Sub RaiseMouseUp(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseUp(Me, m)
    End Sub

    Protected Sub RaiseMouseLeave(ByVal sender As Object, ByVal m As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseLeave(Me, m)
    End Sub

    Protected Sub RaiseBeforeDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent BeforeDeleted(Me, New System.EventArgs) 'First notifies parent object deletion is coming.
    End Sub

    Protected Sub RaiseObjectDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent ObjectDeleted(Me, New System.EventArgs) 'Then notifies parent the object have been deleted.
    End Sub

    Protected Sub RaiseSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Selected(Me, New System.EventArgs)
    End Sub

    Public MustOverride Sub Move(ByVal Dx As Integer, ByVal Dy As Integer)
    Public MustOverride Property Location() As Point
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs) Implements garviTor.IGraphicsBase.Redraw


#Region "Virtual mouse events."
    ''' <summary>
    ''' These handlers are attached in the constructors, either to the render control or to the
    ''' source object, and run on that side's events.
    ''' </summary>
    Protected MustOverride Sub On_KeyDown(ByVal sender As Object, ByVal k As KeyEventArgs)
    Protected MustOverride Sub On_MouseUp(ByVal sender As Object, ByVal m As MouseEventArgs)
    Protected MustOverride Sub On_MouseMove(ByVal sender As Object, ByVal m As MouseEventArgs)
    Protected MustOverride Sub On_MouseDown(ByVal sender As Object, ByVal m As MouseEventArgs)
    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

    Protected Overridable Sub CloneCommon(ByVal obj As GraphicObjectBase)
        ' CloneCommon copies through the properties, so setting Visible on the clone repaints the
        ' clone's control only if the value differs from the clone's own.
        obj.Visible = Visible
        obj.Locked = Locked
        obj.Sizeable = Sizeable
    End Sub
#End Region

End Class
