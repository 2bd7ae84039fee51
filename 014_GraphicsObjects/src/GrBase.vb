' Defines a small family of shapes that are painted straight onto a host control rather than being
' controls themselves. GrBase holds the shared state: visibility, location, a fore brush, a back
' brush and an icon. It leaves painting and refreshing to derived classes. VisorLabel draws a text
' string at the location and repaints by refreshing its host control. BVButton builds on
' VisorLabel to draw an image or a scroll-button glyph, and it turns the host's mouse presses
' inside its rectangle into a Click event and a pushed state. Redraw is not hooked to the host's
' Paint event here, so it has to be called from the host's painting.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Public MustInherit Partial Class GrBase
    Implements garviTor.IGraphics
    Implements garviTor.IIconnable

    Protected intVisible As Boolean
    Protected intLocation As Point
    ''' <summary>
    ''' The fore and back brushes are not created here; VisorLabel.Initialize makes them. ForeColor
    ''' and BackColor read and write them directly, so they need that setup to have run first.
    ''' </summary>
    Protected intBrush As SolidBrush
    Protected intBrshBack As SolidBrush
    Protected intIco As Icon

    Public MustOverride Sub Refresh() Implements garviTor.IGraphics.Refresh
    Public MustOverride Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs) Implements garviTor.IGraphicsBase.Redraw

    Public Overridable Property Visible() As Boolean
        Get
            Visible = intVisible
        End Get
        Set(ByVal Value As Boolean)
            intVisible = Value
        End Set
    End Property

    Public Overridable Property ForeColor() As Color
        Get
            Return intBrush.Color
        End Get
        Set(ByVal Value As Color)
            intBrush.Color = Value
        End Set
    End Property

    Public Overridable Property BackColor() As Color
        Get
            Return intBrshBack.Color
        End Get
        Set(ByVal Value As Color)
            intBrshBack.Color = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property X() As Integer
        Get
            X = intLocation.X
        End Get
        Set(ByVal Value As Integer)
            ' intLocation is a Point field, so assigning its X member updates the stored location
            ' directly.
            intLocation.X = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property Y() As Integer
        Get
            Y = intLocation.Y
        End Get
        Set(ByVal Value As Integer)
            intLocation.Y = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property Location() As Point
        Get
            Location = intLocation
        End Get
        Set(ByVal Value As Point)
            intLocation = Value
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon Implements garviTor.IIconnable.Icon
        Get
            Return intIco
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            intIco = Value
        End Set
    End Property

    ''' <summary>
    ''' Hide and Show only flip the flag. Nothing is repainted until Refresh is called, and Redraw
    ''' then skips or draws the object.
    ''' </summary>
    Public Overridable Sub Hide()
        intVisible = False
    End Sub

    Public Overridable Sub Show()
        intVisible = True
    End Sub

End Class

Public Partial Class BVButton
    Inherits VisorLabel

    ''' <summary>
    ''' Sets the click behaviour: Toggle flips Pushed on each press, while Push sets it on press and
    ''' clears it on release.
    ''' </summary>
    Protected intButtonStyle As EButtonStyle
    ''' <summary>
    ''' The scroll-button glyph is what Redraw draws when no image was given.
    ''' </summary>
    Protected intStyle As ScrollButton
    Protected intIcon As Drawing.Image
    Protected intPushedIcon As Drawing.Image

    Protected intToolTipTex As String
    Protected intPushed As Boolean

    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New(ByVal ParentCtl As Control, ByVal Size As Size)
        ' The base constructor has already run Initialize once, through the override below, before
        ' intSize is set. Calling it again re-creates the brushes and the font.
        MyBase.New(ParentCtl)
        intSize = Size
        Initialize()
    End Sub

    Public Sub New(ByVal ParentCtl As Control, ByVal Size As Size, ByVal Style As ScrollButton)
        ' Only the base constructor runs Initialize here, so the mouse hooks come from that single
        ' call.
        MyBase.New(ParentCtl)
        intSize = Size
        intStyle = Style
    End Sub

    Public Sub New(ByVal ParentCtl As Control, ByVal Location As Point, ByVal bmp As Drawing.Image, ByVal PushedBmp As Drawing.Image)
        MyBase.New(ParentCtl)
        intIcon = bmp
        intPushedIcon = PushedBmp
        intLocation = Location
        ' The size comes from the normal image, and the pushed image is drawn stretched into the
        ' same rectangle.
        intSize = intIcon.Size
    End Sub

    Public Sub New(ByVal ParentCtl As Control, ByVal Location As Point, ByVal IconName As String, ByVal PuchedIconName As String)

        MyBase.New(ParentCtl)

        intLocation = Location

        ' Dir looks the name up in the current directory and returns just the file name when it is
        ' found, so equality means the file exists. The Bitmap is then loaded by the same relative
        ' name.
        If Dir(Environment.CurrentDirectory & "\" & IconName, Microsoft.VisualBasic.FileAttribute.Archive) = IconName Then
            intIcon = New Bitmap(IconName)
            intSize = intIcon.Size
            If Dir(Environment.CurrentDirectory & "\" & PuchedIconName, Microsoft.VisualBasic.FileAttribute.Archive) = PuchedIconName Then
                intPushedIcon = New Bitmap(PuchedIconName)
            Else
                ' A missing pushed image falls back to the Minus.bmp resource embedded with this
                ' type.
                intPushedIcon = New Bitmap(Me.GetType, "Minus.bmp")
            End If
        Else
            ' When the normal image is missing, both images come from embedded resources, whatever
            ' the pushed name is.
            intIcon = New Bitmap(Me.GetType, "Plus.bmp")
            intPushedIcon = New Bitmap(Me.GetType, "Minus.bmp")
            intSize = intIcon.Size
        End If

    End Sub

    ''' <summary>
    ''' Hooks the control's mouse; removing first keeps one hook when the Size constructor runs
    ''' Initialize a second time.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        RemoveHandler intControl.MouseDown, AddressOf On_MouseDown
        RemoveHandler intControl.MouseUp, AddressOf On_MouseUp
        AddHandler intControl.MouseDown, AddressOf On_MouseDown
        AddHandler intControl.MouseUp, AddressOf On_MouseUp
    End Sub

    Public Property ToolTipTex() As String
        Get
            Return intToolTipTex
        End Get
        Set(ByVal Value As String)
            intToolTipTex = Value
        End Set
    End Property

    Public Property Pushed() As Boolean
        Get
            Return intPushed
        End Get
        Set(ByVal Value As Boolean)
            intPushed = Value
        End Set
    End Property

    Public Property ButtonStyle() As EButtonStyle
        Get
            Return intButtonStyle
        End Get
        Set(ByVal Value As EButtonStyle)
            intButtonStyle = Value
        End Set
    End Property

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        If intVisible = False Then Exit Sub

        ' A loaded image takes precedence over the scroll glyph. The glyph is always drawn in the
        ' Normal state, so Pushed shows only for image buttons.
        If Not intIcon Is Nothing Then
            If intPushed = True Then
                p.Graphics.DrawImage(intPushedIcon, New Rectangle(intLocation, intSize))
            Else
                p.Graphics.DrawImage(intIcon, New Rectangle(intLocation, intSize))
            End If
        Else
            ControlPaint.DrawScrollButton(p.Graphics, New Rectangle(intLocation, intSize), intStyle, ButtonState.Normal)
        End If
    End Sub

    Protected Sub On_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The hit test uses the host control's coordinates. With Location (10,10) and Size 16x16,
        ' a press at (25,25) counts and one at (26,10) does not, because the right and bottom
        ' edges are excluded.
        If New Rectangle(intLocation, intSize).Contains(e.X, e.Y) Then
            If intButtonStyle = EButtonStyle.Toggle Then
                intPushed = Not intPushed
            Else
                intPushed = True
            End If
            ' Click is raised before the repaint, so handlers already see the new Pushed value.
            RaiseEvent Click(Me, New System.EventArgs)
            Refresh()
        End If
    End Sub

    Protected Sub On_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' There is no hit test on release. A Push button clears wherever the mouse is let go, and
        ' a Toggle button keeps its state.
        If intButtonStyle = EButtonStyle.Push Then
            If intPushed = True Then
                intPushed = False
                Refresh()
            End If
        End If
    End Sub
End Class

Public Partial Class VisorLabel
    Inherits GrBase 'I could use Icomponent as well: so I can use it in the designer.

    Protected intLabel As String
    Protected intFont As System.Drawing.Font
    Protected intSize As Size
    ''' <summary>
    ''' This is the host control that Refresh repaints. It is Nothing when the label is built from
    ''' text only, in which case Refresh does nothing.
    ''' </summary>
    Protected intControl As Control

    Public Sub New(ByVal Text As String)
        MyBase.New()
        intLabel = Text
        Initialize()
    End Sub

    Public Sub New(ByVal RenderControl As Control)
        MyBase.New()
        intControl = RenderControl
        intLabel = "x"
        Initialize()
    End Sub

    Public Sub New(ByVal RenderControl As Control, ByVal Text As String)
        MyBase.New()
        intControl = RenderControl
        intLabel = Text
        Initialize()
    End Sub

    ''' <summary>
    ''' Defaults for every constructor: visible, black text, Arial 10 and a Transparent back, which
    ''' Redraw does not fill. The size is left as the caller set it.
    ''' </summary>
    Protected Overridable Sub Initialize()
        intVisible = True
        intBrush = New SolidBrush(Color.Black)
        intBrshBack = New SolidBrush(Color.Transparent)
        intFont = New Font("Arial", 10)
    End Sub

    ''' <summary>
    ''' Width and Height are the size of the text as drawn in the label's font.
    ''' </summary>
    Public ReadOnly Property Width() As Integer
        Get
            ' Width and Height are measured with TextRenderer, while Redraw sizes its background
            ' with Graphics.MeasureString, so the two sizes need not match.
            Return TextRenderer.MeasureText(intLabel, intFont).Width
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return TextRenderer.MeasureText(intLabel, intFont).Height
        End Get
    End Property

    ''' <summary>
    ''' Size is stored for derived classes such as BVButton; the label's own Redraw never reads it.
    ''' </summary>
    <Browsable(False)> _
    Public Overridable Property Size() As Size
        Get
            Size = intSize
        End Get
        Set(ByVal Value As Size)
            intSize = Value
        End Set
    End Property

    Public Overridable Property Text() As String
        Get
            Text = intLabel
        End Get
        Set(ByVal Value As String)
            intLabel = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overridable Property Font() As System.Drawing.Font
        Get
            Font = intFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            intFont = Value
        End Set
    End Property

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        If intVisible = True Then
            ' The test compares known-color identity, so only a Transparent back, the Initialize
            ' default, skips the fill. Any other colour paints a box 2 pixels wider and taller
            ' than the text: text measuring 30 by 15 gets a 32 by 17 box at Location.
            If Me.intBrshBack.Color.ToKnownColor <> Color.Transparent.ToKnownColor Then
                Dim strSize As Drawing.SizeF = p.Graphics.MeasureString(intLabel, Me.intFont)
                p.Graphics.FillRectangle(intBrshBack, intLocation.X, intLocation.Y, strSize.Width + 2, strSize.Height + 2)
            End If
            ' The text is drawn after the fill so that it sits on top of it.
            p.Graphics.DrawString(intLabel, Me.intFont, intBrush, intLocation.X, intLocation.Y)
        End If
    End Sub

    Public Overrides Sub Refresh()

        If intControl Is Nothing Then Exit Sub

        intControl.Refresh()

    End Sub

End Class
