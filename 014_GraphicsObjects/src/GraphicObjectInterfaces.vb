' Declares the contracts for graphic objects and for visors. IGraphicObject gathers the mouse,
' key, hide, delete and select interfaces and adds Locked and Sizeable. IVisorBase gathers many
' visor capabilities plus Refresh. IVisorWithGoV adds preview images for a GraphOfVisorBase, and
' IVisorXY adds axis types, symmetry and the data ranges of IVisorDataRanges.
Imports garviTor

Public Interface IGraphicObject
    Inherits IGraphicsBase
    Inherits IMouseEvents
    Inherits IKeyEvents
    Inherits IHideable
    Inherits IDeleteableEvents
    Inherits ISelecteable
    ''' <summary>
    ''' Shadows re-declares MouseLeave with MouseEventArgs, hiding any event of that name from the
    ''' inherited interfaces.
    ''' </summary>
    Shadows Event MouseLeave(ByVal sender As Object, ByVal m As MouseEventArgs)
    ''' <summary>
    ''' In the objects shown here, a click still selects a locked object but does not grab it for
    ''' moving.
    ''' </summary>
    Property Locked() As Boolean
    Property Sizeable() As Boolean

End Interface

Public Interface IHideable
    Property Visible() As Boolean
End Interface

Public Interface IImageChange
    Function GetPreviewImage() As Image
End Interface

Public Interface IGraphicsShared
    Property Pen() As Pen
    Property Font() As Font
End Interface

''' <summary>
''' Interface that allows a graphic object to be selected,
''' that is, to be the object of the selected event
''' </summary>
Public Interface ISelecteable

    ''' <summary>
    ''' Line, RectHandle and RectangleObject raise this from mouse-down when a click selects them.
    ''' </summary>
    Event Selected(ByVal sender As Object, ByVal e As EventArgs)
    Property IsSelected() As Boolean

End Interface

''' <summary>
''' binds to the specified object
''' </summary>
Public Interface IObjectBinding

    Property BindedObject() As Object

End Interface

Public Interface ISharedDrwCtl
    Property RenderControl() As Control
End Interface

Public Interface IVisorBase
    Inherits IIdentificable
    Inherits CYSANEX.Math.ICalcS
    Inherits CYSANEX.Math.IInvCalcS
    Inherits IGraphics
    Inherits IMidRange.IZoomable
    Inherits IVisorEvents
    Inherits IMidRange.IScreen
    Inherits ISharedDrwCtl
    Inherits IMidRange.IAutoScalable
    Inherits IMidRange.IGetBitmap
    Inherits IDataChangeEvent
    Inherits IVisorCoordinates
    Inherits ICursorPosition
    Sub Refresh()
End Interface

Public Interface IVisorCoordinates
    Function XCoordinate(ByVal s As Single) As Single
    Function YCoordinate(ByVal s As Single) As Single
    Function Coordinate(ByVal p As PointF) As PointF
    Function Coordinate(ByVal x As Single, ByVal y As Single) As PointF
    ''' <summary>
    ''' Read-only, so callers can ask whether an axis is logarithmic but cannot switch it through
    ''' this interface.
    ''' </summary>
    ReadOnly Property XIsLogaritmic() As Boolean
    ReadOnly Property YIsLogaritmic() As Boolean
End Interface

Public Interface IVisorEvents
    Inherits IMouseEventsBase
    Event ScaleChange(ByVal sender As Object, ByVal e As EventArgs)
End Interface

Public Interface IVisorWithGoV
    Inherits IVisorBase
    Function GetPreviewImage(ByVal GoV As GraphOfVisorBase) As Image
    ''' <summary>
    ''' Lets the caller fix the image size; the other overload leaves the size to the
    ''' implementation.
    ''' </summary>
    Function GetPreviewImage(ByVal GoV As GraphOfVisorBase, ByVal size As Size) As Image

End Interface

Public Interface IVisorXY
    Inherits IVisorWithGoV
    Inherits IVisorDataRanges
    Property XAxisType() As EAxisType
    Property YAxisType() As EAxisType
    Property IsSimetrical() As Boolean

End Interface

Public Interface IVisorDataRanges
    Property XMin() As Double
    Property XMax() As Double
    Property YMin() As Double
    Property YMax() As Double

End Interface

Public Interface IVisorScale
    ReadOnly Property UsedScale() As MidRange.ScaleBasic
End Interface


Public Enum TypeOfVisorLine
    Solid
    OnlyCalculatedPoints
    SolidWithCalculatedPoints
End Enum
