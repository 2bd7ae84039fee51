' Represents a collapsible, named group of list rows inside a CategorizedList. Add attaches rows
' and routes their Selected events through OnSomeSelected to the group's own selection event, and
' Clear detaches them. Whenever Y or Location changes, SetPositions stacks the rows under the
' header and refreshes the frame height; while expanded, Height reports the same total. The
' plus/minus button toggles intExpanded and raises OnExpand, and Redraw paints the header plus the
' rows only when expanded. CompareTo and ItemGroupComparer order groups by name.
Imports GraphicsObjects
Imports garviTor

<CLSCompliant(True)> Public Class ItemGroup
    Inherits CommonItemBase
    Implements IComparable

    Protected intExpanded As Boolean
    Protected intText As String
    Protected intBrushCell As SolidBrush
    Protected intSelectedObj As Object
    Protected AList As BvArrayList
    Protected intRect As FrameBorders

    Protected WithEvents intBVButton As BVButton

    Public Event OnExpand(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New(ByVal ParentControl As CategorizedList, ByVal Category As String)
        MyBase.New(ParentControl)
        Me.intText = Category
        Me.Initialize()
    End Sub

    Protected Overridable Sub Initialize()
        Me.AList = New BvArrayList
        Me.intExpanded = True
        Me.intBVButton = _
            New BVButton( _
                Me.intParentControl, _
                New Point(0, 0), _
                New Bitmap(Me.GetType(), "Plus.bmp"), _
                New Bitmap(Me.GetType(), "Minus.bmp") _
            )
        Me.intBVButton.ButtonStyle = EButtonStyle.Reverse
        ' The frame starts out covering the whole parent control; its height is later recomputed
        ' from the rows.
        Me.intRect = New FrameBorders(0, 0, Me.intParentControl.Width, Me.intParentControl.Height)
        ' Passes the parent's row height and its TopBorder minus 2 to the frame; the TopBorder
        ' read back from intRect is the header offset used by Height and SetPositions.
        Me.intRect.Reset(DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight, DirectCast(Me.intParentControl, CategorizedList).TopBorder - 2, DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight, 0)
        Me.intPen = New Pen(Color.LightGray)

        Me.intBrushCell = New SolidBrush(DirectCast(Me.intParentControl, CategorizedList).GroupColor)
        Me.intPen.Width = 1
        Me.intBackColor = Color.White
        Me.intForeColor = Color.Black
        Me.intBrush = New SolidBrush(intBackColor)
        Me.intBrushText.Color = Me.intParentControl.ForeColor
        Me.intFont = New Font("Arial", 10, FontStyle.Bold)
    End Sub

    Public ReadOnly Property InnerObject() As Object
        Get
            Return Me.intSelectedObj
        End Get
    End Property

    Public Property Name() As String
        Get
            Return Me.intText
        End Get
        Set(ByVal Value As String)
            ' Empty names are ignored, keeping the previous text.
            If Value = "" Then Return
            Me.intText = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Dim t As Integer
            ' Expanded: header offset plus every row height plus 2, stored back into the frame;
            ' e.g. TopBorder 20 and three 18-pixel rows give 76. Collapsed: TopBorder + 1 only,
            ' e.g. 21.
            If Me.intExpanded Then
                Dim h As Integer = Me.intRect.TopBorder
                For t = 0 To Me.AList.Count - 1
                    h += CType(Me.AList.Item(t), CommonItemBase).Height
                Next
                Me.intRect.Height = h + 2
                Return Me.intRect.Height
            Else
                Return Me.intRect.TopBorder + 1
            End If
        End Get
    End Property

    Public Overrides Property Y() As Integer
        Get
            Return Me.intRect.Y
        End Get
        Set(ByVal Value As Integer)
            ' Moving the group repositions the button and all its rows.
            Me.intRect.Y = Value
            Me.SetPositions()
        End Set
    End Property

    Public Overrides Property Location() As Point
        Get
            Return Me.intRect.Location
        End Get
        Set(ByVal Value As Point)
            Me.intRect.Location = Value
            Me.SetPositions()
        End Set
    End Property

    ''' <summary>
    ''' Sums the heights of rows 0 to index inclusive, so the result is the bottom of that row
    ''' relative to the first; e.g. heights 18 and 18 with index 1 give 36. An empty list yields
    ''' TopBorder, and an index out of range breaks into an attached debugger and otherwise returns
    ''' 0.
    ''' </summary>
    Private ReadOnly Property GetInitialItemYPosition(ByVal index As Integer) As Integer
        Get
            If Me.AList.Count = 0 Then
                Return Me.intRect.TopBorder
            ElseIf index < Me.AList.Count And index >= 0 Then
                Dim Y As Integer = 0, i As Integer
                For i = 0 To index
                    Y += CType(Me.AList.Item(i), CommonItemBase).Height
                Next
                Return Y
            Else
                Debugger.Break()
            End If
        End Get
    End Property

    Private ReadOnly Property GetTotalItemHeight() As Integer
        Get
            ' With no rows, the empty-list branch is reached before the index of -1 is used.
            Return GetInitialItemYPosition(Me.AList.Count - 1)
        End Get
    End Property

    Public Sub Add(ByVal itm As ListItem)
        Me.AList.Add(itm)
        itm.ParentGroup = Me
        ' Each added row gets this group as parent and reports its selection to it.
        AddHandler itm.Selected, AddressOf Me.On_SomeSelected
    End Sub

    Public Sub Clear()
        Dim itm As ListItem
        Dim i As Integer
        ' Handlers are removed before the list is emptied, so cleared rows no longer raise
        ' selection through this group.
        For i = 0 To Me.AList.Count - 1
            itm = CType(Me.AList.Item(i), ListItem)
            RemoveHandler itm.Selected, AddressOf Me.On_SomeSelected
        Next
        Me.AList.Clear()
    End Sub

    Protected Overloads Sub SetPositions()
        ' Rows start below the header offset; e.g. Y 100, TopBorder 20 and two 18-pixel rows place
        ' them at 120 and 138 and give a frame height of 58, matching the Height getter.
        Dim y As Integer = Me.intRect.Y + Me.intRect.TopBorder
        Me.intBVButton.Location = New Point(Me.intRect.X + 2, Me.intRect.Y + 2)
        Dim i As Integer
        For i = 0 To Me.AList.Count - 1
            CType(Me.AList.Item(i), CommonItemBase).Y = y
            y += CType(Me.AList.Item(i), CommonItemBase).Height
        Next
        Me.intRect.Height = y - Me.intRect.Y + 2
    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        Dim i As Integer
        ' Header band across the full width, one default row tall, in the parent's group colour.
        p.Graphics.FillRectangle(Me.intBrushCell, Me.intRect.X, Me.intRect.Y, Me.intRect.Width, DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight)
        If Me.intExpanded Then
            ' Left strip, one row height wide, running down the expanded group; ListItem
            ' rectangles start at the same offset.
            p.Graphics.FillRectangle(Me.intBrushCell, Me.intRect.X, Me.intRect.Y, DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight, Me.intRect.Height - 1)
            For i = 0 To Me.AList.Count - 1
                CType(Me.AList.Item(i), CommonItemBase).Redraw(sender, p)
            Next
        End If

        ' Button and label are painted after the rows so they stay on top of the header.
        Me.intBVButton.Redraw(sender, p)

        p.Graphics.DrawString(Me.intText, Me.intFont, Me.intBrushText, CSng(Me.intRect.XLabelsWidth + 1), CSng(Me.intRect.Y))
    End Sub

    Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles intBVButton.Click
        ' The group is expanded whenever the button is not pushed; OnExpand listeners see a
        ' different Height afterwards.
        Me.intExpanded = Not Me.intBVButton.Pushed
        RaiseEvent OnExpand(Me, New EventArgs)
    End Sub

    Protected Sub On_SomeSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Forwards with the group itself as sender, so the clearing branch in OnSomeSelected is
        ' skipped for row selections.
        Me.OnSomeSelected(Me, e)
    End Sub

    Public Overrides Sub OnSomeSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only a sender other than this group clears IsSelected on intSelectObj before the event
        ' is re-raised.
        If sender IsNot Me Then
            Me.intSelectObj.IsSelected = False
        End If
        Me.RaiseSelected(sender, e)
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is ItemGroup Then
            ' Ascending by name using VB string comparison, e.g. this Beta and other Alpha give 1;
            ' any argument that is not a group gives -1.
            If CType(obj, ItemGroup).intText < Me.intText Then
                Return 1
            ElseIf CType(obj, ItemGroup).intText = Me.intText Then
                Return 0
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
End Class 'ItemGroup

Public Class ItemGroupComparer
    Implements IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If (TypeOf x Is ItemGroup) And (TypeOf y Is ItemGroup) Then
            ' Returns 1 when x's name sorts first, so sorting with this comparer gives descending
            ' names; e.g. x Alpha and y Beta give 1. Any argument that is not a group gives -1.
            If CType(x, ItemGroup).Name < CType(y, ItemGroup).Name Then
                Return 1
            ElseIf CType(x, ItemGroup).Name = CType(y, ItemGroup).Name Then
                Return 0
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
End Class 'ItemGroupComparer
