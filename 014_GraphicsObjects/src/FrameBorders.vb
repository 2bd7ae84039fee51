''' <summary>
''' Splits a screen rectangle into a plotting area and the margins around it: a left strip for
''' labels, a bottom strip for labels, and top and right borders. The outer rectangle is the stored
''' state. DataRectangle is recomputed from it and the four margins on every read, so a change to
''' either shows up at once. Each setter that moves or resizes the outer rectangle then calls
''' ResizeFromScreen, which pins the rectangle to the origin when IsDesplaced is off. The
''' ExpandableObjectConverter lets a property grid show it as a nested, expandable entry.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class FrameBorders
    Public Const defXLabelsWidth As Integer = 60
    Public Const defYLabelsHeight As Integer = 30
    Public Const defFrameBorders As Integer = 10
    Public Const defYBorderHeight As Integer = 10

    Protected intFrameRect As Rectangle
    Protected intIsDesplaced As Boolean
    Protected intIsSimetrical As Boolean
    Protected intXLabelsWidth As Integer
    Protected intYLabelsHeight As Integer
    Protected intRightBorder As Integer
    Protected intTopBorder As Integer

    Public Sub New(ByVal ScreenRectangle As Rectangle)
        ' Initialize must run first so the margins and IsDesplaced are set before the
        ' ScreenRectangle setter calls ResizeFromScreen. With IsDesplaced True, the given location
        ' is kept.
        Initialize()
        Me.ScreenRectangle = ScreenRectangle
    End Sub

    Public Sub New(ByVal X As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Initialize()
        Me.ScreenRectangle = New Rectangle(X, y, width, height)
    End Sub

    Protected Sub Initialize()
        intXLabelsWidth = defXLabelsWidth
        intYLabelsHeight = defYLabelsHeight
        intTopBorder = defYBorderHeight
        intRightBorder = defYBorderHeight
        intIsDesplaced = True
    End Sub

    Property IsDesplaced() As Boolean
        Get
            Return intIsDesplaced
        End Get
        Set(ByVal Value As Boolean)
            intIsDesplaced = Value
            ' Turning the flag off moves the frame to (0,0) at once, while turning it on leaves
            ' the current location alone.
            If Not intIsDesplaced Then
                Me.ResizeFromScreen()
            End If
        End Set
    End Property

    Property IsSimetrical() As Boolean
        Get
            Return intIsSimetrical
        End Get
        Set(ByVal Value As Boolean)
            intIsSimetrical = Value
            If intIsSimetrical Then
                ' Squares the data area by shrinking the outer rectangle along the longer data
                ' side. Example: a 0,0,400,300 frame with default margins gives 330x260 data. The
                ' width is not smaller, so the frame width becomes 260+60+10 = 330, and the data
                ' area becomes 260x260.
                If Me.DataRectangle.Width < Me.DataRectangle.Height Then
                    intFrameRect.Height = DataRectangle.Width + intYLabelsHeight + intTopBorder
                Else : intFrameRect.Width = DataRectangle.Height + intXLabelsWidth + intRightBorder
                End If
            End If
        End Set
    End Property

    Property XLabelsWidth() As Integer
        Get
            Return intXLabelsWidth
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative values throw and keep the old margin. A valid value takes effect on
            ' the next DataRectangle read, without moving the frame.
            If Value > 0 Then
                intXLabelsWidth = Value
            Else : Throw New System.Exception("Border must be greater than Zero")
            End If
        End Set
    End Property

    Property YLabelsHeight() As Integer
        Get
            Return intYLabelsHeight
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                intYLabelsHeight = Value
            Else : Throw New System.Exception("Border must be greater than Zero")
            End If
        End Set
    End Property

    Property TopBorder() As Integer
        Get
            Return intTopBorder
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                intTopBorder = Value
            Else : Throw New System.Exception("Border must be greater than Zero")
            End If
        End Set
    End Property

    Property RightBorder() As Integer
        Get
            Return intRightBorder
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                intRightBorder = Value
            Else : Throw New System.Exception("Border must be greater than Zero")
            End If
        End Set
    End Property

    Overridable ReadOnly Property DataRectangle() As Rectangle
        Get
            ' Example with the default margins and a 0,0,400,300 frame: X = 0+60, Y = 0+10, width
            ' = 400-60-10 = 330, height = 300-30-10 = 260. A frame smaller than its margins gives
            ' a negative width or height.
            Return New Rectangle( _
            intFrameRect.Left + intXLabelsWidth, _
            intFrameRect.Top + intTopBorder, _
            intFrameRect.Width - intXLabelsWidth - intRightBorder, _
            intFrameRect.Height - intYLabelsHeight - intTopBorder)
        End Get
    End Property

    Overridable Property ScreenRectangle() As Rectangle
        Get
            Return intFrameRect
        End Get
        Set(ByVal Value As Rectangle)
            intFrameRect = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property Location() As Point
        Get
            Return intFrameRect.Location
        End Get
        Set(ByVal Value As Point)
            intFrameRect.Location = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property Size() As Size
        Get
            Return intFrameRect.Size
        End Get
        Set(ByVal Value As Size)
            intFrameRect.Size = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property Width() As Integer
        Get
            Return intFrameRect.Width
        End Get
        Set(ByVal Value As Integer)
            intFrameRect.Width = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property Height() As Integer
        Get
            Return intFrameRect.Height
        End Get
        Set(ByVal Value As Integer)
            intFrameRect.Height = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property X() As Integer
        Get
            Return intFrameRect.X
        End Get
        Set(ByVal Value As Integer)
            intFrameRect.X = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Property Y() As Integer
        Get
            Return intFrameRect.Y
        End Get
        Set(ByVal Value As Integer)
            intFrameRect.Y = Value
            ResizeFromScreen()
        End Set
    End Property

    Overridable Sub Reset(ByVal LeftBorder As Integer, ByVal rightBorder As Integer, ByVal topBorder As Integer, ByVal BottomBorder As Integer)
        ' Left maps to the X-label width and bottom maps to the Y-label height. Unlike the
        ' single-margin setters, these values are not checked against zero.
        intXLabelsWidth = LeftBorder
        intYLabelsHeight = BottomBorder
        intTopBorder = topBorder
        intRightBorder = rightBorder
        ResizeFromScreen()
    End Sub

    Protected Overridable Sub ResizeFromScreen()
        ' Only the location is affected and the size is kept. With IsDesplaced on, this does
        ' nothing.
        If Not intIsDesplaced Then
            intFrameRect.X = 0
            intFrameRect.Y = 0
        End If
    End Sub

End Class
