' Fills an owner-drawn drop-down list with every KnownColor name and paints each entry as a colour
' swatch followed by its name. Populate, called from Initialize, fills the items once.
' OnMeasureItem sizes each row and records the widest text in maxwid, which OnDropDown turns into
' the list width. OnDrawItem paints the rows, and SelectedColor maps between the displayed name
' and a Color in both directions.
Imports garviTor

<System.ComponentModel.Designer("System.Windows.Forms.Design.ComboBoxDesigner, System.Design, Version=1.0.5000.0, " & _
"Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")> _
Public Class ColorComboBox
    Inherits System.Windows.Forms.ComboBox

    Private both As Boolean
    ''' <summary>
    ''' Widest item text measured so far, in pixels; it only grows and is read when the list opens.
    ''' </summary>
    Private maxwid As Integer
    ''' <summary>
    ''' Arial 10 font shared by measuring and drawing, so row sizes match the painted text.
    ''' </summary>
    Private afont As Font
    protected Const Espace as Single = 1.2
    Protected intBrush As SolidBrush
    Protected intPen As Pen

    Public Sub New()
        MyBase.New()

        Initialize()

    End Sub

    Public Sub Initialize()
        ' Standard stuff
        afont = New Font("Arial", 10)
        Me.MaxDropDownItems = 20
        Me.IntegralHeight = False
        Me.Sorted = False
        both = False

        ' Handle drawing
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' Variable owner drawing makes the control call OnMeasureItem for each item and OnDrawItem
        ' for painting.
        Me.DrawMode = DrawMode.OwnerDrawVariable

        Me.intPen = New Pen(Color.Black)

        ' Populate combos
        Populate()
    End Sub
    ''' <summary>
    ''' The getter resolves the shown item text as a colour name. The setter rejects colours with no
    ''' KnownColor value, warning through MessageManager; otherwise it selects the list entry whose
    ''' text equals the enum name.
    ''' </summary>
    Public Property SelectedColor() As Color
        Get
            Return Color.FromName(Me.Text)
        End Get
        Set(ByVal Value As Color)
            Dim i As Integer
            Dim KColor As KnownColor = Value.ToKnownColor

            ' This happens when custom colors are selected
            ' in the properties dialog box
            If KColor = 0 Then
                Me.Text = "UnkNown Color"
                MessageManager.Send(Me, New MessageEventArgs("This Color is UnKnown", MessageEventArgs.EMessageType.Warning))
                Return
            End If

            ' Scroll it to selection
            Me.Text = KColor

            ' Make selected item highlighted
            If Me.Items.Contains(KColor.ToString) Then
                ' Linear search; the Contains check above already guarantees a match exists.
                For i = 0 To Me.Items.Count - 1
                    If Me.Items(i) = KColor.ToString Then
                        Me.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        End Set
    End Property

    Protected Sub Populate()
        Dim Colors As Type
        Dim strArray As String()
        Dim i As Integer

        ' Managed color object
        Colors = GetType(KnownColor)

        ' Loop array of color names to add to the combo
        strArray = [Enum].GetNames(Colors)
        ' Names are added in enum declaration order, and Sorted is False so that order is kept.
        For i = 0 To strArray.GetUpperBound(0)
            Me.Items.Add((strArray(i)))
        Next i

        ' Initialize first item
        If Me.Items.Count > 0 Then
            Me.SelectedIndex = 0
        End If
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        If e.Index > -1 Then
            ' Calculate maximum width available
            Dim g As Graphics = Me.CreateGraphics
            Dim siz As SizeF
            siz = g.MeasureString(Me.Items(e.Index).ToString, Me.afont)

            ' Row height follows the measured text but is capped at 20 pixels.
            e.ItemHeight = siz.Height
            If siz.Width > Me.maxwid Then
                Me.maxwid = siz.Width
            End If
            If e.ItemHeight > 20 Then
                e.ItemHeight = 20
            End If
            g.Dispose()
        End If
        MyBase.OnMeasureItem(e)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        If e.Index > -1 Then
            If (e.State And DrawItemState.Focus) = 0 Then
                ' Not selected
                e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                ' Text starts one row height to the right, leaving a square area for the swatch;
                ' e.g. bounds height 18 gives a 14 by 14 swatch at offset 2 and text at X + 18.
                e.Graphics.DrawString(Me.Items(e.Index).ToString, Me.afont, SystemBrushes.WindowText, e.Bounds.X + e.Bounds.Height, e.Bounds.Y)
            Else
                ' Selected
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                e.Graphics.DrawString(Me.Items(e.Index).ToString, Me.afont, SystemBrushes.HighlightText, e.Bounds.X + e.Bounds.Height, e.Bounds.Y)
            End If

            ' Draw sample
            If intBrush IsNot Nothing Then intBrush.Dispose()
            intBrush = New SolidBrush(Color.FromName(Me.Items(e.Index).ToString))
            e.Graphics.FillRectangle(intBrush, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4))

            e.Graphics.DrawRectangle(intPen, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Height - 4, e.Bounds.Height - 4))
        End If
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        ' Adds 30 pixels of room beyond the widest text, e.g. maxwid 150 gives a 180 pixel list.
        Me.DropDownWidth = (Me.maxwid + 30)
        MyBase.OnDropDown(e)
    End Sub

End Class
