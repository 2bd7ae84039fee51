' Paints an embedded bitmap as a button through paint events. Each constructor loads the bitmap
' and sizes the bounds to it at the origin. Location and Rectangle then move or resize those
' bounds. Redraw fills the bounds with the icon.
Imports System.Drawing
Imports System.Windows.Forms
Imports garviTor


Partial Public Class DesignerButton
    Implements garviTor.IGraphicsBase, garviTor.IMouseEvents
    ''' <summary>
    ''' Set to Close by the default constructor and to Custom when a resource name is given.
    ''' </summary>
    Protected intUsedIcon As UsedIcon
    Protected intIcon As Image
    Protected intToolTipTex As String
    Protected intRectangle As Rectangle
    Public Sub New()
        MyBase.New()
        intUsedIcon = UsedIcon.Close
        Call Initialize("close.bmp")
    End Sub
    Public Sub New(ByVal IconName As String)
        MyBase.New()
        intUsedIcon = UsedIcon.Custom
        Call Initialize(IconName)
    End Sub
    ''' <summary>
    ''' Loads the embedded bitmap IconName and sizes the button to it at 0,0.
    ''' </summary>
    Protected Sub Initialize(ByVal IconName As String)
        ' Loads a manifest resource named IconName, qualified by the namespace of the runtime
        ' type. A subclass therefore looks in its own assembly and namespace.
        intIcon = New Bitmap(Me.GetType, IconName)
        intRectangle = New Rectangle(0, 0, intIcon.Width, intIcon.Height)
    End Sub

    Public Property Icon() As Image
        Get
            Return intIcon
        End Get
        Set(ByVal Value As Image)
            ' The bounds keep their size, so a new image is stretched into them.
            intIcon = Value
        End Set
    End Property
    Public Property ToolTipTex() As String
        Get
            Return intToolTipTex
        End Get
        Set(ByVal Value As String)
            intToolTipTex = Value
        End Set
    End Property
    Public Enum UsedIcon
        Close
        Minimize
        Maximize
        Custom
    End Enum

    Public Property Location() As Point
        Get
            Return intRectangle.Location
        End Get
        Set(ByVal Value As Point)
            ' Keeps width and height, so a 16x16 icon moved to (5,5) covers (5,5) to (21,21).
            intRectangle.Location = Value
        End Set
    End Property

    Public Property Rectangle() As System.Drawing.Rectangle
        Get
            Return intRectangle
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            intRectangle = Value
        End Set
    End Property

    Public Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Implements IGraphicsBase.Redraw
        ' Scales the icon to fit the bounds, so a 16x16 bitmap in a 32x32 rectangle draws at
        ' double size.
        p.Graphics.DrawImage(intIcon, intRectangle)
    End Sub

    Public Event MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Implements IMouseEvents.MouseClick
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Implements IMouseEvents.MouseDoubleClick
    Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Implements IMouseEvents.MouseDown
    Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Implements IMouseEvents.MouseMove
    Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Implements IMouseEvents.MouseUp
End Class
