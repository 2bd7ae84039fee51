Imports GraphicsObjects
Imports garviTor

''' <summary>
''' A list item that also holds its own items, so groups can appear inside a list as rows.
''' </summary>
Public Class ListItemGroup
	Inherits ListItem

	''' <summary>
	''' True while the children are shown; OnButtonClick sets it from the button's Pushed state, and
	''' Height, Redraw and SetPositions all branch on it.
	''' </summary>
	Protected intExpanded As Boolean
	Protected intBrushCell As SolidBrush
	Protected intSelectedObj As Object
	''' <summary>
	''' Child rows, each cast to CommonItemBase when it is measured, positioned or drawn.
	''' </summary>
	Protected AList As BvArrayList
	Protected intRect As FrameBorders

	Protected WithEvents intBVButton As BVButton

	Public Event OnExpand(ByVal sender As Object, ByVal e As System.EventArgs)

	Public Sub New(ByVal ParentControl As CategorizedList, ByVal MemberName As String)
		MyBase.New(ParentControl, MemberName)
	End Sub

	''' <summary>
	''' This override runs from ListItem's constructor through MyBase.New, before anything in this
	''' class's constructor body.
	''' </summary>
	Protected Overrides Sub Initialize(ByVal ParentControl As CategorizedList, ByVal MemberName As String)
		Me.intName = MemberName
		Me.AList = new BvArrayList
		Me.intExpanded = True
		Me.intBVButton = _
		    New BVButton( _
		        Me.intParentControl, new Point(0, 0), New Bitmap(Me.GetType(), "Plus.bmp"), New Bitmap(Me.GetType(), "Minus.bmp") _
		    )
		Me.intBVButton.ButtonStyle = EButtonStyle.Reverse
		Me.intRect = New FrameBorders(0, 0, ParentControl.Width, ParentControl.Height)
		' The second value is 0 here, where ItemGroup passes the list's TopBorder - 2.
		Me.intRect.Reset(ParentControl.DefaultRowHeight, 0, ParentControl.DefaultRowHeight, 0)

		Me.intPen = New Pen(Color.LightGray)

		Me.intBrushCell = New SolidBrush(CType(Me.intParentControl, CategorizedList).GroupColor)
		Me.intPen.Width = 1
		Me.intBackColor = Color.White
		Me.intForeColor = Color.Black
		Me.intBrush = new SolidBrush(intBackColor)
		Me.intBrushText.Color = Me.intParentControl.ForeColor
		Me.intFont = new Font("Arial", 10, FontStyle.Bold)
	End Sub


	''' <summary>
	''' When expanded, the height is TopBorder plus every child's height plus 2, and it is written
	''' back into intRect. For example, with TopBorder 20 and two 18-pixel children, the height is
	''' 20+36+2 = 58. The collapsed branch leaves intRect.Height unchanged.
	''' </summary>
	Public Overrides ReadOnly Property Height() As Integer
		Get
			Dim i As Integer
			If Me.intExpanded Then
				Dim h As Integer = Me.intRect.TopBorder
				For i = 0 To Me.AList.Count - 1
					h += CType(Me.AList.Item(i), CommonItemBase).Height
				Next
				Me.intRect.Height = h + 2
				Return Me.intRect.Height
			Else
				' Collapsed, only the title area plus 1 counts.
				Return Me.intRect.TopBorder + 1
			End If
		End Get
	End Property

	Public Overrides Property Y() As Integer
		Get
			Return Me.intRect.Y
		End Get
		Set(ByVal Value As Integer)
			' Moving the group restacks its children through SetPositions, so they follow it.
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
	''' Adds up the heights of items 0 through index inclusive, so the result is the bottom offset
	''' of that item, not counting TopBorder. For example, with heights 18 and 18, index 0 gives 18
	''' and index 1 gives 36. An empty list gives TopBorder.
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
			' With an empty list, Count - 1 is -1, but the empty case returns TopBorder before the
			' index is checked.
			Return GetInitialItemYPosition(Me.AList.Count - 1)
		End Get
	End Property

	''' <summary>
	''' Unlike ItemGroup.Add, this leaves the item's ParentGroup and its Selected event untouched.
	''' </summary>
	Public Sub Add(ByVal itm As ListItem)
		' The new item's position is not set here; it is placed only when Y or Location is next
		' assigned.
		Me.AList.Add(itm)
	End Sub

	Public Sub Clear()
		Me.AList.Clear()
	End Sub

	Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
		Dim i As Integer
		' The title band spans the full width and is one DefaultRowHeight tall.
		p.Graphics.FillRectangle(Me.intBrushCell, Me.intRect.X, Me.intRect.Y, Me.intRect.Width, DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight)
		If Me.intExpanded Then
			' When expanded, a stripe DefaultRowHeight wide runs down the group's left side,
			' beside the children.
			p.Graphics.FillRectangle(Me.intBrushCell, Me.intRect.X, Me.intRect.Y, DirectCast(Me.intParentControl, CategorizedList).DefaultRowHeight, Me.intRect.Height - 1)
			For i = 0 To Me.AList.Count - 1
				CType(Me.AList.Item(i), CommonItemBase).Redraw(sender, p)
			Next
		End If

		' The button and the name are drawn after the children, so they end up on top.
		Me.intBVButton.Redraw(sender, p)

		p.Graphics.DrawString(Me.intName, Me.intFont, Me.intBrushText, CSng(Me.intRect.XLabelsWidth + 1), CSng(Me.intRect.Y))
	End Sub

	Protected Sub SetPositions()
		' Children stack below the title area. For example, with Y=100, TopBorder 20 and heights
		' 18 and 18, the children land at 120 and 138, y ends at 156, and the height becomes 58,
		' matching the Height getter.
		Dim y As Integer = Me.intRect.Y + Me.intRect.TopBorder
		' The button sits 2 pixels in from the group's top-left corner.
		Me.intBVButton.Location = New Point(Me.intRect.X + 2, Me.intRect.Y + 2)
		Dim i As Integer
		For i = 0 To Me.AList.Count - 1
			CType(Me.AList.Item(i), CommonItemBase).Y = y
			y += CType(Me.AList.Item(i), CommonItemBase).Height
		Next
		Me.intRect.Height = y - Me.intRect.Y + 2
	End Sub

	Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles intBVButton.Click
		' A pushed button means collapsed. Any listener must lay the rows out again, because
		' Height now changes.
		Me.intExpanded = Not Me.intBVButton.Pushed
		' The sender is the group, not the button.
		RaiseEvent OnExpand(Me, New EventArgs)
	End Sub

End Class 'ListItemGroup
