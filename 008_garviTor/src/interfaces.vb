' Small contracts for naming, description, identity, selection, painting and keyboard or mouse
' event forwarding. The event members use the Windows Forms argument types. IDescribible and
' ISpaceable both extend INameable. IGraphics extends IGraphicsBase with Refresh, and IMouseEvents
' extends IMouseEventsBase with click events.
Option Strict On
Imports System.Windows.Forms

Public Interface IDataChangeEvent
    Event DataChanged(ByVal Sender As Object, ByVal e As EventArgs)
End Interface
Public Interface IDescribible
    Inherits INameable
    Property BriefDescription() As String
    Property Description() As String
End Interface

Public Interface IGraphics
    Inherits IGraphicsBase
    Sub Refresh()
End Interface

<CLSCompliant(True)> _
Public Interface IGraphicsBase
    ''' <summary>
    ''' The signature matches PaintEventHandler, so an implementer's Redraw can be attached directly
    ''' to a control's Paint event.
    ''' </summary>
    Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
End Interface

Public Interface IIconnable
    Property Icon() As System.Drawing.Icon
End Interface

Public Interface IIdentificable
    ReadOnly Property Id() As Integer
    ReadOnly Property Count() As Integer

End Interface

Public Interface IKeyEvents
    Event KeyPress(ByVal sender As Object, ByVal k As KeyPressEventArgs)
    Event KeyUp(ByVal sender As Object, ByVal k As KeyEventArgs)
    Event KeyDown(ByVal sender As Object, ByVal k As KeyEventArgs)
End Interface

Public Interface IMouseEvents
    Inherits IMouseEventsBase
    Event MouseClick(ByVal sender As Object, ByVal m As MouseEventArgs)
    Event MouseDoubleClick(ByVal sender As Object, ByVal m As MouseEventArgs)
End Interface

Public Interface IMouseEventsBase
    Event MouseDown(ByVal sender As Object, ByVal m As MouseEventArgs)
    Event MouseUp(ByVal sender As Object, ByVal m As MouseEventArgs)
    Event MouseMove(ByVal sender As Object, ByVal m As MouseEventArgs)
End Interface

Public Interface INameable
    Property Name() As String
End Interface

Public Interface ISeleccionable
    Property IsSelected() As Boolean
    ''' <summary>
    ''' Has the sender and EventArgs shape of DefaultDelegate, so it can be wired to another
    ''' object's selection event.
    ''' </summary>
    Sub OnSomeSelected(ByVal sender As Object, ByVal e As EventArgs)
End Interface

Public Interface ISpaceable
    Inherits INameable
    Property [NameSpace]() As String
    ReadOnly Property FullName() As String
End Interface
''' <summary>
''' Generic collection contract that also returns its elements as an array of t through Items.
''' </summary>
Public Interface ListItemContainer(Of t)
    Inherits ICollection(Of t)
    ReadOnly Property Items() As t()
End Interface
