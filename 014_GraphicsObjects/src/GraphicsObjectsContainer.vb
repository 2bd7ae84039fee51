' Holds the pen, brush, font and background colour shared by graphic objects, starting from a
' 1-pixel blue pen, a black solid brush, a white background and 10-point Arial. The setters store
' values as given, Nothing included.
Imports System.Drawing
Imports garviTor


Public Class GraphicsObjectsContainer
    Implements IGraphicsShared

    Protected intBrush As Brush
    Protected intPen As Pen
    Protected intBackColor As System.Drawing.Color
    Protected intFont As Font

    Public Sub New()
        intPen = New Pen(Color.Blue)
        intPen.Width = 1
        intBackColor = Color.White
        intBrush = New SolidBrush(Color.Black)
        intFont = New Font("Arial", 10.0!)
    End Sub

    Public Overridable Property Font() As Font Implements IGraphicsShared.Font
        Get
            Return intFont
        End Get
        Set(ByVal Value As Font)
            intFont = Value
        End Set
    End Property

    Public Overridable Property Pen() As Pen Implements IGraphicsShared.Pen
        Get
            Return intPen
        End Get
        Set(ByVal Value As Pen)
            intPen = Value
        End Set
    End Property

    ''' <summary>
    ''' The field is typed Brush, but in this class only SolidBrush values reach it, which the
    ''' getter's implicit narrowing conversion relies on.
    ''' </summary>
    Public Overridable Property Brush() As SolidBrush
        Get
            Return intBrush
        End Get
        Set(ByVal Value As SolidBrush)
            intBrush = Value
        End Set
    End Property

End Class
