''' <summary>
''' Base of the markers drawn over a visor: a label with its own pen.
''' </summary>
Public MustInherit Class CursorBase
    Inherits GraphicsObjects.VisorLabel

    ''' <summary>
    ''' Created black. Cursor.Redraw sets its colour to BackColor before each draw.
    ''' </summary>
    Protected intPen As Pen

    Public Sub New(ByVal RenderControl As Control)
        MyBase.New(RenderControl)
        intPen = New Pen(Color.Black)
    End Sub

    ''' <summary>
    ''' Reads and writes the label text that Redraw prints, so renaming a cursor changes its
    ''' caption.
    ''' </summary>
    Public Property Name() As String
        Get
            Return intLabel
        End Get
        Set(ByVal Value As String)
            intLabel = Value
        End Set
    End Property
End Class

''' <summary>
''' A measuring cursor on one graph: a cross-hair at Location (pixels) labelled with Position
''' (data units), drawn in BackColor.
''' </summary>
Public Class Cursor
    Inherits CursorBase

    Public Enum EMouseSelectButton
        Left
        Right
    End Enum

    Protected intGoV As GraphicsObjects.GraphOfVisorSimple
    Protected intActionButton As EMouseSelectButton
    ''' <summary>
    ''' Set by the caller in data units. Nothing here derives it from intLocation, which is in
    ''' pixels, so keeping the two in step is the caller's job.
    ''' </summary>
    Protected intPosition As PointF

    Public Sub New(ByVal GoV As GraphicsObjects.GraphOfVisorSimple)
        MyBase.New(GoV.Visor.RenderControl)
        intGoV = GoV
    End Sub

    Public Property ActionButton() As EMouseSelectButton
        Get
            Return intActionButton
        End Get
        Set(ByVal Value As EMouseSelectButton)
            intActionButton = Value
        End Set
    End Property

    Public Property Position() As PointF
        Get
            Return intPosition
        End Get
        Set(ByVal Value As PointF)
            intPosition = Value
        End Set
    End Property

    Public ReadOnly Property GraphOfVisor() As GraphicsObjects.GraphOfVisorSimple
        Get
            Return intGoV
        End Get
    End Property

    ''' <summary>
    ''' Draws a full-width and a full-height line through intLocation, then the caption 2 px right
    ''' of and below the crossing. Position is formatted with G4, so a name C1 at (3.14159, -0.5)
    ''' reads "C1 (3.142; -0.5)". A hidden cursor draws nothing.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        If Not intVisible Then Exit Sub
        intPen.Color = BackColor
        p.Graphics.DrawLine(intPen, intLocation.X, 0, intLocation.X, intControl.Height)
        p.Graphics.DrawLine(intPen, 0, intLocation.Y, intControl.Width, intLocation.Y)
        p.Graphics.DrawString(intLabel & " (" & intPosition.X.ToString("G4") & "; " & intPosition.Y.ToString("G4") & ")", _
                              intFont, intBrush, intLocation.X + 2, intLocation.Y + 2)
    End Sub

    ''' <summary>
    ''' Invalidates the whole render control, so the cursor reappears only when that control's Paint
    ''' reaches Redraw.
    ''' </summary>
    Public Overrides Sub Refresh()
        intControl.Invalidate()
    End Sub
End Class

''' <summary>
''' Holds the two cursors whose values the derived class exposes.
''' </summary>
Public Class CursorsPropertiesBase
    Protected intCursor1 As CursorBase
    Protected intCursor2 As CursorBase

    Public Sub New(ByVal C1 As CursorBase, ByVal C2 As CursorBase)
        intCursor1 = C1
        intCursor2 = C2
    End Sub
End Class

''' <summary>
''' The two cursors' positions and their differences, read live for the property grid.
''' </summary>
Public Class CursorsProperties
    Inherits CursorsPropertiesBase

    ''' <summary>
    ''' Accepts only Cursor, so the CType casts in the getters below never meet another CursorBase.
    ''' </summary>
    Public Sub New(ByVal Cursor1 As Cursor, ByVal Cursor2 As Cursor)
        MyBase.New(Cursor1, Cursor2)
    End Sub

    ''' <summary>
    ''' Each getter reads the cursor's current Position, so the values follow any later move without
    ''' copying.
    ''' </summary>
    Public ReadOnly Property X1() As Single
        Get
            Return CType(intCursor1, Cursor).Position.X
        End Get
    End Property

    Public ReadOnly Property Y1() As Single
        Get
            Return CType(intCursor1, Cursor).Position.Y
        End Get
    End Property

    Public ReadOnly Property X2() As Single
        Get
            Return CType(intCursor2, Cursor).Position.X
        End Get
    End Property

    Public ReadOnly Property Y2() As Single
        Get
            Return CType(intCursor2, Cursor).Position.Y
        End Get
    End Property

    ''' <summary>
    ''' Second minus first, so the sign follows cursor order. For example, X1 = 1.5 and X2 = 4 give
    ''' 2.5, and swapping the cursors gives -2.5.
    ''' </summary>
    Public ReadOnly Property DeltaX() As Single
        Get
            Return X2 - X1
        End Get
    End Property

    Public ReadOnly Property DeltaY() As Single
        Get
            Return Y2 - Y1
        End Get
    End Property
End Class
