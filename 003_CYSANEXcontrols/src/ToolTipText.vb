''' <summary>
''' Shows wrapped text, an optional image and an optional close button inside a borderless, topmost
''' popup form that hosts this control. Initialize builds that form, and Show and Hide display or
''' conceal it. A timer hides the popup after Delay seconds unless the interval is the sentinel
''' value 1, which keeps the popup shown. Redraw paints both the control and the form. When the
''' Parent control is disposed, DeInitialize stops the timer and disposes the popup.
''' </summary>
<CLSCompliant(True)> _
Public Class ToolTipText

    Protected WithEvents intPopUpFrm As Form
    Protected intPen, intPenTckr As Pen
    Protected intBrushFont As SolidBrush
    Protected intFont As Font
    Protected img As Image
    Protected intShowTracker As Boolean
    Protected intToolTipStyle As eToolTipStyle
    Protected intUseDefaultColors As Boolean
    Protected intAutoReSize As Boolean
    Protected WithEvents intTimer As Timer
    Protected WithEvents ctrl As Control
    Protected TxtWrapp As garviTor.TextArrayWrapper
    ''' <summary>
    ''' Corner radius in pixels for the rounded border drawn in the Info style.
    ''' </summary>
    Protected intRadio As Integer = 10
    Private TackingArea As Rectangle

    Enum eToolTipStyle
        [Default]
        Info
    End Enum

#Region " Constructor "

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Initialize()
    End Sub
    Sub New(ByVal ParentControl As Control)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Parent = ParentControl
        Initialize()
    End Sub

#End Region
#Region " Protected Methodes "

    ''' <summary>
    ''' Runs after InitializeComponent. It creates the popup form and puts this control inside it.
    ''' Pens are created before SetDefaultColors, because the BackColor setter does nothing while
    ''' intPen is Nothing. An interval of 1 is the sentinel for "stay visible".
    ''' </summary>
    Protected Overridable Sub Initialize()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        '
        Me.intPopUpFrm = New Form
        With Me.intPopUpFrm
            .ControlBox = False
            .FormBorderStyle = FormBorderStyle.None
            .Name = "ToolTipText"
            .Text = "ToolTipText"
            .ShowInTaskbar = False
            .TopMost = True
        End With
        Me.Text = "ToolTipText"
        intPen = New Pen(Color.DarkGray)
        intPenTckr = New Pen(Color.DarkGray)
        intBrushFont = New SolidBrush(Color.Black)
        intFont = New Font("Arial", 10)
        intTimer = New Timer
        intTimer.Interval = 1

        TxtWrapp = New garviTor.TextArrayWrapper
        ' Text starts 10 px in from the left and 30 px down and is 20 px narrower than the
        ' control; Redraw later moves its Y.
        TxtWrapp.Bounds = New Rectangle(Me.Location.X + 10, Me.Location.Y + 30, Me.Width - 20, Me.Height)

        intUseDefaultColors = True
        intPopUpFrm.Controls.Add(Me)
        intPopUpFrm.Size = Me.Size
        SetDefaultColors()
        intAutoReSize = True
    End Sub

    ''' <summary>
    ''' Called when the parent control is disposed. Removing the Disposed handler and clearing ctrl
    ''' keeps the disposed parent from holding a reference to this tooltip.
    ''' </summary>
    Protected Overridable Sub DeInitialize()
        intTimer.Stop()
        RemoveHandler intPopUpFrm.Paint, AddressOf Redraw
        intPopUpFrm.Dispose()
        intPopUpFrm = Nothing
        If Not ctrl Is Nothing Then
            RemoveHandler ctrl.Disposed, AddressOf Ctrl_Dispose
        End If
        ctrl = Nothing
    End Sub

    Protected Sub Ctrl_Dispose(ByVal sender As Object, ByVal e As EventArgs)
        Me.DeInitialize()
    End Sub

#End Region
#Region " Properties "

    Public Property ShowCloseButton() As Boolean
        Get
            Return Me.BtnClose.Visible
        End Get
        Set(ByVal Value As Boolean)
            BtnClose.Visible = Value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Delay is in seconds, and interval 1 is reported as -1, meaning permanent. Values &lt;= 0
    ''' give the sentinel, values below 0.1 are raised to 100 ms, and the rest are scaled. For
    ''' example, 2.5 becomes 2500 ms and reads back as 2.5, while 0.05 becomes 100 ms and reads back
    ''' as 0.1. Only the &lt;= 0 case can produce 1.
    ''' </summary>
    Public Property Delay() As Single
        Get
            Select Case intTimer.Interval
                Case 1 ' Visible Permante
                    Return -1
                Case Else
                    Return intTimer.Interval / 1000
            End Select
        End Get
        Set(ByVal Value As Single)
            If Value <= 0 Then
                intTimer.Interval = 1
            ElseIf Value < 0.1 Then
                intTimer.Interval = 100
            Else
                intTimer.Interval = Value * 1000
            End If
        End Set
    End Property

    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As Color)
            ' intPopUpFrm is created before intPen in Initialize, so this check also ensures the
            ' form exists. The color is applied to the popup form.
            If Not intPen Is Nothing Then
                intPopUpFrm.BackColor = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Public Property ToolTipStyle() As eToolTipStyle
        Get
            Return Me.intToolTipStyle
        End Get
        Set(ByVal Value As eToolTipStyle)
            ' Runs only on a real change. With default colors on, the style picks the background:
            ' white for Default, SystemColors.Info for Info.
            If Me.intToolTipStyle = Value = False Then
                Me.intToolTipStyle = Value
                If Me.intUseDefaultColors = True Then
                    Me.SetDefaultColors()
                End If
                Me.Refresh()
            End If
        End Set
    End Property

    Public Property ShowTracker() As Boolean
        Get
            Return Me.intShowTracker
        End Get
        Set(ByVal Value As Boolean)
            If Me.intShowTracker = Value = False Then
                Me.intShowTracker = Value
                Me.Refresh()
            End If
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return Me.img
        End Get
        Set(ByVal Value As Image)
            Me.img = Value
        End Set
    End Property

    Public Property AutoReSize() As Boolean
        Get
            Return Me.intAutoReSize
        End Get
        Set(ByVal Value As Boolean)
            Me.intAutoReSize = Value
        End Set
    End Property

    Public Overloads Property Text() As String
        Get
            ' The text lives in the wrapper; an empty string is returned before the wrapper
            ' exists.
            If Not TxtWrapp Is Nothing Then
                Return TxtWrapp.Text
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            If Not TxtWrapp Is Nothing Then
                TxtWrapp.Text = Value
            End If
        End Set
    End Property

    Public Overloads Property Parent() As Control
        Get
            Return ctrl
        End Get
        Set(ByVal Value As Control)
            If Not Me.ctrl Is Nothing Then
                RemoveHandler ctrl.Disposed, AddressOf Ctrl_Dispose
            End If
            Me.ctrl = Value
            If Not Me.ctrl Is Nothing Then
                AddHandler ctrl.Disposed, AddressOf Ctrl_Dispose
            End If
        End Set
    End Property

    Public Overloads Property Location() As Point
        Get
            Return Me.intPopUpFrm.Location
        End Get
        Set(ByVal Value As Point)
            ' With a parent, the value is taken as client coordinates of that control and
            ' converted to screen coordinates; without one, it is used as a screen position.
            If Me.ctrl Is Nothing Then
                Me.intPopUpFrm.Location = Value
            Else
                Me.intPopUpFrm.Location = Me.ctrl.PointToScreen(Value)
            End If
        End Set
    End Property

    Public Property UseDefaultColor() As Boolean
        Get
            Return Me.intUseDefaultColors
        End Get
        Set(ByVal Value As Boolean)
            Me.intUseDefaultColors = Value
            ' Turning defaults on reapplies them at once; turning them off keeps the current
            ' colors.
            If Value Then Me.SetDefaultColors()
        End Set
    End Property

#End Region
#Region " Methodes "

    ''' <summary>
    ''' Handles Paint for both the control and the popup form. TxtHOffset first serves as a flag (0
    ''' means text is present); nothing is drawn without text.
    ''' </summary>
    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint, intPopUpFrm.Paint
        Dim TxtHOffset As Integer
        If Not TxtWrapp.Text Is Nothing AndAlso Not TxtWrapp.Text Is String.Empty Then
            TxtHOffset = 0
        Else
            TxtHOffset = 1
        End If

        If TxtHOffset = 0 Then
            ' Image
            If Not (img Is Nothing) Then
                ' The image is drawn at (10,10) at 25x25, and the text then starts at y = 40.
                ' Without an image, the text starts at y = 0.
                TxtHOffset = 10
                p.Graphics.DrawImage(img, 10, TxtHOffset, 25, 25)
                TxtHOffset = 40
            End If

            TxtWrapp.Y = TxtHOffset
            TxtWrapp.WrappText(p.Graphics, intFont)
            ' With auto-resize, a wrapped height of 60 and an image give a height of 100. The
            ' resize triggers OnResize, which resizes the popup form to match.
            If Me.intAutoReSize = True Then
                Me.Height = TxtWrapp.WrappedTextHeight + TxtHOffset
                Me.Width = TxtWrapp.WrappWidth
            End If

            If intToolTipStyle = eToolTipStyle.Default Then
                p.Graphics.DrawLine(intPen, 0, 0, Me.Width, 0)
                p.Graphics.DrawLine(intPen, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
                p.Graphics.DrawLine(intPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
                p.Graphics.DrawLine(intPen, 0, 0, 0, Me.Height)
            Else
                ' Each corner is a 90-degree arc in a 20x20 box (2 * intRadio): 180 for top-left,
                ' 270 for top-right, 0 for bottom-right, 90 for bottom-left. The straight edges
                ' join the arcs radius pixels from each end, and the -1 keeps the right and bottom
                ' edges inside the client area.
                p.Graphics.DrawArc(intPen, 0, 0, 2 * intRadio, 2 * intRadio, 180, 90)
                p.Graphics.DrawLine(intPen, intRadio, 0, Me.Width - intRadio, 0)
                p.Graphics.DrawArc(intPen, Me.Width - 2 * intRadio - 1, 0, 2 * intRadio, 2 * intRadio, 270, 90)

                p.Graphics.DrawLine(intPen, intRadio, Me.Height - 1, Me.Width - intRadio, Me.Height - 1)
                p.Graphics.DrawArc(intPen, Me.Width - 2 * intRadio - 1, Me.Height - 2 * intRadio - 1, 2 * intRadio, 2 * intRadio, 0, 90)

                p.Graphics.DrawLine(intPen, Me.Width - 1, intRadio, Me.Width - 1, Me.Height - intRadio)
                p.Graphics.DrawArc(intPen, 0, Me.Height - 2 * intRadio - 1, 2 * intRadio, 2 * intRadio, 90, 90)

                p.Graphics.DrawLine(intPen, 0, intRadio, 0, Me.Height - intRadio)
            End If
            TxtWrapp.Draw(p.Graphics, intFont, intBrushFont)

            'Tracker
            If intShowTracker Then
                Dim PenTckr As New Pen(Color.Gray)
                PenTckr.Width = 1
                TxtHOffset = 10
                Dim LnKX1 As Integer = Width - 100
                Dim LnKX2 As Integer
                If BtnClose.Visible Then
                    LnKX2 = BtnClose.Location.X - 4
                Else
                    LnKX2 = Width - 4
                End If
                p.Graphics.DrawLine(PenTckr, LnKX1, TxtHOffset, LnKX2, TxtHOffset)
                LnKX1 += 2
                TxtHOffset += 4
                p.Graphics.DrawLine(PenTckr, LnKX1, TxtHOffset, LnKX2, TxtHOffset)
                LnKX1 += 2
                TxtHOffset += 4
                p.Graphics.DrawLine(PenTckr, LnKX1, TxtHOffset, LnKX2, TxtHOffset)
                PenTckr.Dispose()
            End If

        End If

    End Sub

    Public Sub SetDefaultColors()
        If Me.intToolTipStyle = eToolTipStyle.Default Then
            Me.BackColor = Color.White
        Else
            Me.BackColor = SystemColors.Info
        End If
    End Sub

    Public Overloads Sub Show()
        ' With no text there is nothing to show, so the popup stays hidden.
        If TxtWrapp.Text Is Nothing Or TxtWrapp.Text Is String.Empty Then Return
        MyBase.Show()
        intPopUpFrm.Show()
        ' The timer runs only for a real delay; interval 1 keeps the popup up until Hide is
        ' called.
        If intTimer.Interval > 1 Then
            intTimer.Start()
        End If
        ' Focus is handed back to Parent, or otherwise to ParentForm.
        If Not Parent Is Nothing Then
            Parent.Focus()
        ElseIf Not ParentForm Is Nothing Then
            ParentForm.Focus()
        End If
    End Sub

    Public Overloads Sub Hide()
        Me.intTimer.Stop()
        intPopUpFrm.Hide()
    End Sub
#End Region
#Region " Events "

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Resize can occur during InitializeComponent, before Initialize has created the popup.
        ' After that, the form's client area, the wrap width and the close button (10 px from the
        ' top and right) follow the control's size.
        If Not intPopUpFrm Is Nothing Then
            intPopUpFrm.ClientSize = Me.Size
            TxtWrapp.WrappWidth = Width
            BtnClose.Location = New Point(Me.Width - BtnClose.Width - 10, 10)
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Hide()
    End Sub

    ''' <summary>
    ''' One-shot behavior: the tick stops the timer and hides the popup.
    ''' </summary>
    Protected Sub OnTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles intTimer.Tick
        Me.intTimer.Stop()
        Me.Hide()
    End Sub

#End Region

End Class
