' Serves as the base for objects drawn inside a 2D visor. It holds the pen, the two scales, the
' line and data lists and a selection helper, and leaves scale handling to subclasses through
' OnVisorScaleChanged. Initialize ties the object to its parent visor, runs OnVisorScaleChanged
' once, and then subscribes to the visor's ScaleChange event and to the shared Selected event, so
' selecting another object clears this one's selection. Appearance setters repaint the parent
' visor. The DrawValues overloads turn screen points into lines or markers, using the line style
' and point type chosen by subclasses.
Option Strict Off
Imports CYSANEX.Math

Public MustInherit Class GraphOfVisorBase
    Inherits garviTor.IdentificableDescribible
    Implements IGraphObject, garviTor.IDataChangeEvent, garviTor.ISeleccionable, MidRange.IVariableIsReal

#Region " INTERFASES IMPLEMENTADAS "
    Protected intSelectObj As garviTor.Seleccionable
    Event DataChanged(ByVal sender As Object, ByVal e As EventArgs) Implements garviTor.IDataChangeEvent.DataChanged
#End Region

#Region "PROPIEDADES"
    Protected intSnapShot As Bitmap
    Protected intIcon As Icon
    Protected intPen As Pen
    Protected intArrayLinesR As ArrayList
    Protected ArrayData As ArrayList
    Protected intScaleY As MidRange.BVScale
    Protected intScaleX As MidRange.BVScale
    Protected intParentVisor As Visor2DGoV
    Protected ptrObject As MidRange.IOutput
    Protected intAutoShow As Boolean
#End Region
    Public Overloads Property IsSelected() As Boolean Implements garviTor.ISeleccionable.IsSelected
        Get
            Return intSelectObj.IsSelected
        End Get
        Set(ByVal Value As Boolean)
            intSelectObj.IsSelected = Value
        End Set
    End Property

    Protected MustOverride Sub OnVisorScaleChanged(ByVal sender As Object, ByVal e As EventArgs)

#Region "CREATORES Y DESTRUCTORES"
    Public Sub New(ByVal ParentVisor As IVisorBase)
        Initialize(New Pen(Color.Black), ParentVisor)
    End Sub
    Public Sub New(ByVal ParentVisor As IVisorBase, ByVal UsedPen As Pen)
        Initialize(UsedPen, ParentVisor)
    End Sub

    Protected Overridable Overloads Sub Initialize(ByVal UsedPen As Pen, ByVal ParentVisor As IVisorBase)
        intAutoShow = True
        If intSelectObj IsNot Nothing Then
            intSelectObj = New garviTor.Seleccionable
        End If
        ' The parent must be a Visor2DGoV and must also implement IVisorEvents for the AddHandler
        ' below; otherwise the cast throws.
        intParentVisor = CType(ParentVisor, Visor2DGoV)
        intSelectObj = New garviTor.Seleccionable
        ' The pen is kept by reference, so the width, colour and alignment set next also change
        ' the caller's Pen object, replacing whatever the caller gave it.
        intPen = UsedPen
        intPen.Width = 2
        intPen.Color = Color.Red
        intPen.Alignment = Drawing2D.PenAlignment.Inset
        ' The icon resource named GoV.ico is looked up through the runtime type, so a subclass
        ' needs that resource reachable from its own type.
        intIcon = New Icon(Me.GetType, "GoV.ico")
        intScaleX = New MidRange.BVScale()
        intScaleY = New MidRange.BVScale()
        intScaleY.AllowScreenInversion = True
        intArrayLinesR = New ArrayList
        ArrayData = New ArrayList
        ' This first call happens before subscribing, so a subclass gets its initial scale even if
        ' the visor never raises ScaleChange. It runs from the base constructor, before
        ' derived-class field initializers have run.
        OnVisorScaleChanged(Me, New System.EventArgs)
        AddHandler CType(ParentVisor, IVisorEvents).ScaleChange, AddressOf Me.OnVisorScaleChanged
        ' Selected is subscribed on the type rather than on an instance, so every GraphOfVisorBase
        ' hears every selection.
        AddHandler garviTor.Seleccionable.Selected, AddressOf OnSomeSelected
    End Sub

#End Region

    <System.ComponentModel.Category("Appearance")> _
    Public Property Width() As Integer
        Get
            Return CInt(intPen.Width)
        End Get
        Set(ByVal Value As Integer)
            ' Only 1 to 5 is accepted. A value of 0, 6 or a negative leaves the width unchanged
            ' and sends an error message instead of throwing.
            If Value <= 5 And Value > 0 Then
                intPen.Width = Value
                intParentVisor.Refresh()
            Else : garviTor.MessageManager.Send(Me, New garviTor.MessageEventArgs("El ancho de un lapiz en un GoV esta entre 1 y 5", garviTor.MessageEventArgs.EMessageType.Error))
            End If
        End Set
    End Property

    Protected intVisible As Boolean
    <System.ComponentModel.Category("Behaviour")> _
    Public Property Show() As Boolean Implements IGraphObject.Show
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike Color, this refreshes even when the value is unchanged and raises no
            ' DataChanged.
            intVisible = Value
            intParentVisor.Refresh()
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Public Property Color() As System.Drawing.Color
        Get
            Return intPen.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If intPen.Color <> Value Then
                intPen.Color = Value
                intParentVisor.Refresh()
                RaiseEvent DataChanged(Me, New EventArgs)
            End If
        End Set
    End Property

#Region "IVariableIsReal"
    Public Overridable Property VariableIsReal() As CYSANEX.Math.VariableMain Implements MidRange.IVariableIsReal.VariableIsReal
        Get
            ' The value comes from ptrObject only when it implements IVariableIsReal; otherwise
            ' VariableMain.UnKnown is returned.
            If TypeOf ptrObject Is MidRange.IVariableIsReal Then
                Return CType(ptrObject, MidRange.IVariableIsReal).VariableIsReal
            Else : Return VariableMain.UnKnown
            End If
        End Get
        Set(ByVal value As CYSANEX.Math.VariableMain)
            If TypeOf ptrObject Is MidRange.IVariableIsReal Then
                CType(ptrObject, MidRange.IVariableIsReal).VariableIsReal = value
            Else : garviTor.MessageManager.Send(Me, New garviTor.MessageEventArgs("No se le puede setear el tipo de variable independiente al objeto " + Convert.ToString(ptrObject), garviTor.MessageEventArgs.EMessageType.Error))
            End If
        End Set
    End Property
#End Region

#Region "Visor de Objetos"
    'Clases que heredan deben redefinir que hace con cada variable o punto
    Protected intLineType As TypeOfVisorLine
    Protected intPointType As GraphicUtilities.ETypeOfPoint
    Protected Overridable Overloads Sub DrawValues(ByVal ArrP As PointF(), ByVal intgraph As Graphics)
        DrawValues(ArrP, intgraph, intLineType)
    End Sub
    Protected Overridable Overloads Sub DrawValues(ByVal ArrP As PointF(), ByVal intgraph As Graphics, ByVal LineType As TypeOfVisorLine)
        ' Marker size is the pen width plus 4, so the default 2-pixel pen draws 6-pixel markers.
        ' An unlisted line type calls Debugger.Break and draws nothing.
        If LineType = TypeOfVisorLine.Solid Then
            GraphicUtilities.DrawLines(intgraph, intPen, ArrP)
        ElseIf LineType = TypeOfVisorLine.SolidWithCalculatedPoints Then
            GraphicUtilities.DrawLines(intgraph, intPen, ArrP, intPointType, intPen.Width + 4)
        ElseIf LineType = TypeOfVisorLine.OnlyCalculatedPoints Then
            GraphicUtilities.DrawPoints(intgraph, intPen, ArrP, intPointType, intPen.Width + 4)
        Else : Debugger.Break()
        End If
    End Sub
    Protected Overridable Overloads Sub DrawValues(ByVal P As PointF, ByVal intgraph As Graphics)
        ' A single point is always a cross of size 4, whatever intPointType holds.
        GraphicUtilities.DrawPoint(intgraph, intPen, P, GraphicUtilities.ETypeOfPoint.Cross, 4)
    End Sub

    Public Overridable Sub Clear()
        ' Only the line list is emptied, and ArrayData keeps its items.
        intArrayLinesR.Clear()
    End Sub
#End Region

#Region "Manejo de Mensajes"
    Protected Shared Sub OnSendMessage(ByVal sender As Object, ByVal e As garviTor.MessageEventArgs)
        garviTor.MessageManager.Send(sender, e)
    End Sub
#End Region

#Region "Manejo de Seleccion"
    Protected Sub RaiseDataChanged(ByVal Sender As Object, ByVal e As EventArgs)
        ' Sender and e are ignored and Me is reported, so this can be hooked to other objects'
        ' events to pass their changes on as this object's own.
        RaiseEvent DataChanged(Me, New EventArgs())
    End Sub

    Protected Sub OnSomeSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The sender test stops an object from clearing its own selection when it is the one that
        ' raised Selected.
        If sender Is Me Then ' Do nothing hay alguien que se llama a el mismo
        Else : intSelectObj.IsSelected = False
        End If
    End Sub

    ''' <summary>
    ''' Routes the interface's OnSomeSelected member to the same deselect logic.
    ''' </summary>
    Private Overloads Sub OnSomeSelected2(ByVal sender As Object, ByVal e As System.EventArgs) Implements garviTor.ISeleccionable.OnSomeSelected
        OnSomeSelected(sender, e)
    End Sub
#End Region
End Class
