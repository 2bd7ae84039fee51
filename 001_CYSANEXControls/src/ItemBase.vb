Option Strict On
Option Explicit On 


Imports garviTor

Imports System.Drawing
Imports System.Drawing.Drawing2D
'''    ItemBase es una clase base destinada a ser implementada
'''    por controles que necesitan tener acceso a las
'''    propiedades básicas de colores y rectángulos de diseño

<CLSCompliant(True)> _
Public MustInherit Class CommonItemBase
    Implements IGraphics
    Implements ISeleccionable
    '###################################################
    'Pinceles y lápices y atributos físicos, estos elementos físicos del ITEM creo que
    'son requeridos por todas las clases derivadas y uno no quiere saber nada con ellos.
    'ya que son muchos artefactos físicos que abultan.
    'Aquellas clases derivadas pueden intervenir sobre estos de sus clases 'hijas'
    Protected intBrush As SolidBrush 'fondo
    Protected intBrushSelected As SolidBrush 'fondo
    Protected intBrushText As SolidBrush 'Color del texto
    Protected intPen As Pen 'Lápiz de trazos
    Protected intFont As Font 'Font usado para el texto
    Protected intBackColor As Color 'Color de fondo del bloque
    Protected intForeColor As Color 'Color del texto
    ''' <summary>
    ''' The Handles clauses below follow whatever control this field holds, so assigning another
    ''' control moves the click handlers to it.
    ''' </summary>
    Protected WithEvents intParentControl As Control
    'La barrera para editar la variable intParentControl (sobre todo que está declarada como 'WithEvents') es la declaración como 'Protected'
    'y el uso de la página de propiedades sobre el item.
    Protected b As Rectangle 'Ubicación
    Protected intSelectObj As Seleccionable

    Public Event Selected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ItemFocused(ByVal sender As Object, ByVal e As EventArgs)
    

    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Implements garviTor.IGraphics.Redraw
    '###################################################
    Public Sub New(ByVal ParentControl As Control)
        intParentControl = ParentControl
        intSelectObj = New Seleccionable()
        intSelectObj.IsSelected = False

        intPen = New Pen(System.Drawing.Color.LightGray)
        intBrushSelected = New SolidBrush(System.Drawing.Color.LightGray)

        intPen.Width = 1
        intBackColor = System.Drawing.Color.White
        intForeColor = System.Drawing.Color.Black
        intBrush = New SolidBrush(intBackColor)
        intBrushText = New SolidBrush(intForeColor)
        ' This is the host's Font object itself, not a copy, so it is shared with the host.
        intFont = ParentControl.Font
        ' Each item subscribes to the shared Seleccionable.Selected event through a weak
        ' handler. That shared subscription is what keeps at most one item selected after a double-click.
        AddHandler Seleccionable.Selected, AddressOf New WeakSelectedHandler(Me).OnSelected
    End Sub
    '################################################### IGraphics
    Public Overridable ReadOnly Property Height() As Integer
        Get
            Return b.Height
        End Get
    End Property
    Public Overridable ReadOnly Property Width() As Integer
        Get
            Return b.Width
        End Get
    End Property

    Public Overridable Property Rectangle() As Rectangle
        Get
            Return b
        End Get
        Set(ByVal Value As Rectangle)
            b = Value
        End Set
    End Property

    Public Overridable Property Location() As Point
        Get
            Return b.Location
        End Get
        Set(ByVal Value As Point)
            ' b is a Rectangle structure held in a field, so setting its members changes the
            ' stored bounds in place.
            b.Location = Value
        End Set
    End Property

    Public Overridable Property Y() As Integer
        Get
            Return b.Y
        End Get
        Set(ByVal Value As Integer)
            b.Y = Value
        End Set
    End Property

    Public Overridable Property X() As Integer
        Get
            Return b.X
        End Get
        Set(ByVal Value As Integer)
            b.X = Value
        End Set
    End Property
    Public Sub Refresh() Implements garviTor.IGraphics.Refresh
        ' Repaints the whole host, not only this item's bounds.
        intParentControl.Refresh()
    End Sub
    Public Overridable Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' The right and bottom edges are excluded. For bounds (10,10,20,20), x from 10 to 29
        ' is inside and x = 30 is not.
        Return b.Contains(x, y)
    End Function
    '###################################################
    Protected Sub RaiseSendMessage(ByVal sender As Object, ByVal e As MessageEventArgs)
        MessageManager.Send(sender, e)
    End Sub
    Protected Sub RaiseSelected(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Selected(sender, e)
    End Sub
    Protected Sub RaiseItemFocused(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ItemFocused(sender, e)
    End Sub
    '###################################################
    Protected Overridable Sub On_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles intParentControl.MouseClick
        ' Every item on the host gets the same click. A click inside this item selects it, and
        ' the other items, not containing the point, deselect themselves. Overlapping items
        ' can all end up selected.
        If Me.b.Contains(e.X, e.Y) Then
            If Not Me.intSelectObj.IsSelected Then
                Me.intSelectObj.IsSelected = True
                ' Raised only when the item goes from unselected to selected. Repeated clicks
                ' on an already selected item raise nothing.
                RaiseItemFocused(Me, New System.EventArgs())
            End If
        Else
            If Me.intSelectObj.IsSelected Then
                ' Deselecting on an outside click raises no event.
                Me.intSelectObj.IsSelected = False
            End If
        End If
    End Sub
    Protected Overridable Sub On_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) _
             Handles intParentControl.MouseDoubleClick
        If Me.b.Contains(e.X, e.Y) Then
            ' Broadcasts through the shared Seleccionable event, so every item's
            ' OnSomeSelected runs. The other items clear their selection. This item's own
            ' IsSelected is not changed here.
            Seleccionable.RaiseSelected(Me, New EventArgs())

            RaiseSelected(Me, New EventArgs())
        End If
    End Sub
    '###################################################
    Public Overridable Sub OnSomeSelected(ByVal sender As Object, ByVal e As EventArgs) _
                     Implements garviTor.ISeleccionable.OnSomeSelected
        ' Ignores this item's own broadcast, so a double-click never clears the item that
        ' raised it.
        If sender IsNot Me Then
            intSelectObj.IsSelected = False
        End If
    End Sub

    Public Property IsSelected() As Boolean Implements garviTor.ISeleccionable.IsSelected
        Get
            Return intSelectObj.IsSelected
        End Get
        Set(ByVal Value As Boolean)
            intSelectObj.IsSelected = Value
        End Set
    End Property

    '###################################################
    '###################################################
    Private NotInheritable Class WeakSelectedHandler
        Private ReadOnly target As WeakReference
        Public Sub New(ByVal item As CommonItemBase)
            target = New WeakReference(item)
        End Sub
        Public Sub OnSelected(ByVal sender As Object, ByVal e As EventArgs)
            Dim item As CommonItemBase = TryCast(target.Target, CommonItemBase)
            If item Is Nothing Then
                RemoveHandler Seleccionable.Selected, AddressOf Me.OnSelected
            Else
                item.OnSomeSelected(sender, e)
            End If
        End Sub
    End Class
End Class
