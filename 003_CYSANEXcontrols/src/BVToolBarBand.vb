' Implements one band of a BVToolBar: it owns a button collection, lays the buttons out along the
' parent's dock direction, paints the grip, border, separators, images and drop-down arrows, and
' turns the parent's mouse events into hover highlighting, delayed tooltips, toggle state and
' click events. Layout is done only in UpdateButtons, which writes each button's size and location
' and resizes the band's own rectangle; Redraw and hit-testing then read those values.
' UpdateButtons runs whenever the rectangle, location or collection changes. The hover index
' MouseOver is shared by the mouse handlers, the tooltip timer and Redraw. The mouse handlers are
' bound to the parent's events through Handles clauses.
Imports System.ComponentModel

<Designer("BVToolBarBandDesigner"), _
	DefaultProperty("Buttons"), _
	CLSCompliant(True)> _
Partial Public Class BVToolBarBand
	Inherits BVToolBarObjectBase
	''' <summary>
	''' Index into AList of the button under the pointer, or -1 when there is none; it drives both
	''' the hover frame and the tooltip.
	''' </summary>
	Private MouseOver As Integer

	Protected intImgLst As ImageList
	''' <summary>
	''' Length in pixels of the grip strip before the first button; it is also the band's size along
	''' the dock axis when it is empty or has no parent.
	''' </summary>
	Protected intTrackLenght As Integer
	Protected intSeparatorDefaultLenght As Integer
	Protected intDropDownDefaultLenght As Integer

	Private intBorderStyle As BorderStyle
	Protected DropDownForm As PopUpForm
	Private tltipTxt As ToolTipText
	''' <summary>
	''' Delays showing the tooltip until the pointer has rested on a button; the interval is 500 ms,
	''' set in Initialize.
	''' </summary>
	Private WithEvents tmr As Timer
	Protected AList As BVToolBarButtonCollection

	Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
	Public Event ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
	Public Event ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)

	Public Sub New()
		MyBase.New()
		Initialize()
	End Sub

	Public Sub New(ByVal Name As String)
		MyBase.New()
		Me.Name = Name
		Initialize()
	End Sub

	Private Sub Initialize()
		' The collection gets whatever parent is current at construction; the Parent setter later
		' hands it the real toolbar.
		AList = New BVToolBarButtonCollection(intParent)
		AddHandler AList.Change, AddressOf OnCollectionChange
		tltipTxt = New ToolTipText()
		tmr = New Timer
		tmr.Interval = 500
		MouseOver = -1
		intTrackLenght = 10
		intSeparatorDefaultLenght = 8
		intDropDownDefaultLenght = 10
		' With no parent yet, this only makes the band a 10 by 10 square.
		UpdateButtons()
	End Sub

	Public Property ImageList() As ImageList
		Get
			Return intImgLst
		End Get
		Set(ByVal newVal As ImageList)
			intImgLst = newVal
			If Not intParent Is Nothing Then intParent.Refresh()
		End Set
	End Property
	Public ReadOnly Property Buttons() As BVToolBarButtonCollection
		Get
			Return AList
		End Get
	End Property
	<Browsable(False)> _
	Public Overrides Property Rectangle() As Rectangle
		Get
			' A hidden band reports a zero-size rectangle at its location, because Size returns 0
			' by 0 while hidden.
			If intVisible Then Return intRec
			Return New Rectangle(Location, Size)
		End Get
		Set(ByVal newVal As Rectangle)
			intRec = newVal
			UpdateButtons()
		End Set
	End Property
	<Browsable(False)> _
	Public Overrides Property Location() As Point
		Get
			Return intRec.Location
		End Get
		Set(ByVal newVal As Point)
			intRec.Location = newVal
			UpdateButtons()
		End Set
	End Property
	<Browsable(False)> _
	Public Shadows ReadOnly Property Size() As Size
		Get
			If intVisible Then Return intRec.Size
			Return New Size(0, 0)
		End Get
	End Property
	<Browsable(False)> _
	Public ReadOnly Property Width() As Integer
		Get
			If intVisible Then Return intRec.Width
			Return 0
		End Get
	End Property
	<Browsable(False)> _
	Public ReadOnly Property Height() As Integer
		Get
			If intVisible Then Return intRec.Height
			Return 0
		End Get
	End Property
	<Browsable(False)> _
	Public Overrides Property Parent() As BVToolBar
		Get
			Return intParent
		End Get
		Set(ByVal newVal As BVToolBar)
			' Detaches from the old toolbar's Bands, then passes the new parent to the tooltip,
			' the collection and every button so their own refreshes reach it.
			If intParent Is newVal Then Exit Property
			If Not intParent Is Nothing Then
				If Not intParent Is newVal Then intParent.Bands.Remove(Me)
			End If
			intParent = newVal
			tltipTxt.Parent = intParent
			AList.Parent = newVal
			Dim B As BVToolBarButton
			For Each B In AList
				B.Parent = newVal
			Next
		End Set
	End Property
	Public Property BorderStyle() As BorderStyle
		Get
			Return intBorderStyle
		End Get
		Set(ByVal newVal As BorderStyle)
			intBorderStyle = newVal
			If Not intParent Is Nothing Then intParent.Refresh()
		End Set
	End Property

	Protected Overridable Sub OnTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
		tmr.Stop()
		' Bounds check, because the collection can shrink between the hover and the tick.
		If MouseOver > -1 AndAlso MouseOver < AList.Count Then
			' Places the tooltip 30 pixels below the hovered button's top-left corner.
			tltipTxt.Location = New Point(AList(MouseOver).Location.X, AList(MouseOver).Location.Y + 30)
			tltipTxt.Show()
		End If
	End Sub
	Protected Overridable Sub On_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles intParent.MouseMove
		If Not intVisible OrElse Not intEnabled Then Exit Sub
		Dim i As Integer
		For i = 0 To AList.Count - 1
			' Separators never take hover.
			If AList(i).Style = System.Windows.Forms.ToolBarButtonStyle.Separator Then Continue For
			If AList(i).Visible AndAlso AList(i).Enabled Then
				If AList(i).Rectangle.Contains(e.X, e.Y) Then
					' Acts only when the pointer enters a different button: it hides the old
					' tooltip, starts the timer if the button has tooltip text, and repaints for
					' the new highlight.
					If Not MouseOver = i Then
						tltipTxt.Hide()
						MouseOver = i
						If Not AList(MouseOver).ToolTipText = "" Then
							tltipTxt.Text = AList(MouseOver).ToolTipText
							tmr.Start()
						End If
						intParent.Refresh()
					End If
					' While the pointer stays on the same button, nothing changes and no repaint
					' happens.
					Exit Sub
				End If
			End If
		Next
		' The pointer is over no button: cancel any pending tooltip and clear the highlight,
		' repainting only if there was one.
		tmr.Stop()
		tltipTxt.Hide()
		If Not MouseOver = -1 Then
			MouseOver = -1
			intParent.Refresh()
		End If
	End Sub
	Protected Overridable Sub On_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles intParent.MouseLeave
		tmr.Stop()
		tltipTxt.Hide()
		If Not intVisible Then Exit Sub
		If Not MouseOver = -1 Then
			MouseOver = -1
			intParent.Refresh()
		End If
	End Sub
	''' <summary>
	''' Runs on MouseDown, not on a full click; only the first visible, enabled button containing
	''' the point reacts.
	''' </summary>
	Protected Overridable Sub On_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles intParent.MouseDown
		If Not intVisible Then Exit Sub
		Dim i As Integer
		For i = 0 To AList.Count - 1
			If Not AList(i).Enabled OrElse Not AList(i).Visible Then Continue For
			If AList(i).Rectangle.Contains(e.X, e.Y) Then
				' A toggle flips Pushed, whose setter repaints the parent, and still raises
				' ButtonClick below.
				If AList(i).Style = ToolBarButtonStyle.ToggleButton Then
					AList(i).Pushed = Not AList(i).Pushed
				ElseIf AList(i).Style = ToolBarButtonStyle.DropDownButton Then
					' The arrow zone is the part of the button beyond ButtonSize along the dock
					' axis. Example with Dock Top and ButtonSize 22: a button at X=20 with width
					' 32 gives re at X=42, width 10. A press there with a menu set opens a
					' ContextMenu at the button's bottom-right and raises no ButtonClick; any
					' other press falls through to ButtonClick.
					Dim re As Rectangle = AList(i).Rectangle
					If intParent.Dock = DockStyle.Bottom OrElse intParent.Dock = DockStyle.Top Then
						re.X += intParent.ButtonSize.Width
						re.Width -= intParent.ButtonSize.Width
					Else
						re.Y += intParent.ButtonSize.Height
						re.Height -= intParent.ButtonSize.Height
					End If
					If re.Contains(e.X, e.Y) AndAlso Not AList(i).DropDownMenu Is Nothing Then
						If TypeOf AList(i).DropDownMenu Is ContextMenu Then
							DirectCast(AList(i).DropDownMenu, ContextMenu).Show(intParent, New Point(AList(i).Rectangle.Right, AList(i).Rectangle.Bottom))
						End If
						Exit Sub
					End If
				End If
				RaiseEvent ButtonClick(Me, New BVToolBarButtonClickEventArgs(AList(i)))
				Exit Sub
			End If
		Next

	End Sub
	Protected Sub UpdateButtons()
		' Without a parent there is no ButtonSize or Dock to lay out against.
		If intParent Is Nothing Then
			intRec.Width = intTrackLenght
			intRec.Height = intTrackLenght
			Exit Sub
		End If
		Dim i As Integer
		Dim accs As Integer = 0
		' Sizes each button by style: separators take 8 pixels along the axis, drop-downs take
		' ButtonSize plus 10, and the rest take ButtonSize. Positions start after the grip plus
		' one pixel and add the lengths of earlier visible buttons. Example with Dock Top,
		' ButtonSize 22 by 22 and band X=0, for [push, separator, drop-down]: X=11, 33, 41, and
		' accs ends at 62. With any other Dock value, only plain buttons get a size and nothing is
		' positioned.
		For i = 0 To AList.Count - 1
			If AList(i).Style = ToolBarButtonStyle.Separator Then
				If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
					AList(i).Size = New Size(intSeparatorDefaultLenght, intParent.ButtonSize.Height)
				ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
					AList(i).Size = New Size(intParent.ButtonSize.Width, intSeparatorDefaultLenght)
				End If
			ElseIf AList(i).Style = ToolBarButtonStyle.DropDownButton Then
				If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
					AList(i).Size = New Size(intParent.ButtonSize.Width + intDropDownDefaultLenght, intParent.ButtonSize.Height)
				ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
					AList(i).Size = New Size(intParent.ButtonSize.Width, intParent.ButtonSize.Height + intDropDownDefaultLenght)
				End If
			Else
				AList(i).Size = New Size(intParent.ButtonSize.Width, intParent.ButtonSize.Height)
			End If
			If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
				' The cross-axis coordinate is fixed at 2; hidden buttons still get a location but
				' add no length.
				AList(i).Location = New Drawing.Point(intRec.Location.X + intTrackLenght + 1 + accs, 2)
				If AList(i).Visible Then accs += AList(i).Width
			ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
				AList(i).Location = New Drawing.Point(2, intRec.Location.Y + intTrackLenght + 1 + accs)
				If AList(i).Visible Then accs += AList(i).Height
			End If
		Next
		' An empty band shrinks to just its grip.
		If AList.Count = 0 Then
			If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
				intRec.Width = intTrackLenght
			ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
				intRec.Height = intTrackLenght
			End If
		Else
			If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
				' Grip plus total button length plus a 5-pixel end margin; 62 in the example gives
				' a width of 77.
				intRec.Width = accs + intTrackLenght + 5
			ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
				intRec.Height = accs + intTrackLenght + 5
			End If
		End If
		If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
			' The cross-axis size is the button size plus 2, for example 24 for ButtonSize 22.
			intRec.Height = intParent.ButtonSize.Height + 2
		ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
			intRec.Width = intParent.ButtonSize.Width + 2
		End If

	End Sub
	Public Overrides Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs)
		If Not intVisible Then Exit Sub
		Dim imgLst As ImageList
		Dim i As Integer
		' FixedSingle draws an etched 3D border and Fixed3D draws an outset line border in the
		' darkened back colour; any other style draws none.
		If intBorderStyle = BorderStyle.FixedSingle Then
			ControlPaint.DrawBorder3D(P.Graphics, Location.X, Location.Y, Width, Height, Border3DStyle.Etched)
		ElseIf intBorderStyle = BorderStyle.Fixed3D Then
			ControlPaint.DrawBorder(P.Graphics, New Rectangle(Location, Size), ControlPaint.Dark(intParent.BackColor), ButtonBorderStyle.Outset)
		End If
		Dim pn As New Pen(ControlPaint.Dark(intParent.BackColor))
		' Grip: one short line every 2 pixels across the band, each intTrackLenght-6 long (4 by
		' default). With Height 24, MaxY is 11, so 12 lines are drawn.
		If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
			Dim startx As Integer = Location.X + 2
			Dim MaxY As Integer = (Height - 2) / 2
			For i = 0 To MaxY
				Dim y As Integer = Location.Y + 2 * i
				P.Graphics.DrawLine(pn, startx, y, startx + intTrackLenght - 6, y)
			Next
		ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
			Dim starty As Integer = Location.Y + 2
			Dim MaxX As Integer = (Width - 2) / 2
			For i = 0 To MaxX
				Dim x As Integer = Location.X + 2 * i
				P.Graphics.DrawLine(pn, x, starty, x, starty + intTrackLenght - 6)
			Next
		End If
		For i = 0 To AList.Count - 1
			If Not AList(i).Visible Then Continue For
			Dim x As Integer = AList(i).Location.X
			Dim y As Integer = AList(i).Location.Y
			If AList(i).Style = System.Windows.Forms.ToolBarButtonStyle.Separator Then
				If intParent.Dock = DockStyle.Top Or intParent.Dock = DockStyle.Bottom Then
					' Separator line drawn 4 pixels in, the middle of the 8-pixel separator.
					P.Graphics.DrawLine(pn, x + 4, y + 1, x + 4, Height - 4)
				ElseIf intParent.Dock = DockStyle.Left Or intParent.Dock = DockStyle.Right Then
					P.Graphics.DrawLine(pn, x + 1, y + 4, Width - 1, y + 4)
				End If
			Else
				' Pushed toggles draw sunken and the hovered button draws a raised frame; other
				' buttons get no frame, only their image.
				If AList(i).Pushed AndAlso AList(i).Style = ToolBarButtonStyle.ToggleButton Then
					ControlPaint.DrawButton(P.Graphics, x, y, intParent.ButtonSize.Width, intParent.ButtonSize.Height, ButtonState.Pushed)
				ElseIf MouseOver = i Then
					ControlPaint.DrawButton(P.Graphics, x, y, intParent.ButtonSize.Width, intParent.ButtonSize.Height, ButtonState.All)
				End If
				' The band's own ImageList takes precedence over the toolbar's.
				If Not intImgLst Is Nothing Then
					imgLst = intImgLst
				ElseIf Not intParent.ImageList Is Nothing Then
					imgLst = intParent.ImageList
				End If
				If Not imgLst Is Nothing Then
					' The pushed image is used only for an enabled, pushed toggle with an in-range
					' PushedImageIndex; otherwise ImageIndex applies, and an out-of-range index
					' draws no image.
					If AList(i).Pushed AndAlso AList(i).Enabled AndAlso _
						AList(i).Style = ToolBarButtonStyle.ToggleButton AndAlso _
						AList(i).PushedImageIndex < imgLst.Images.Count AndAlso AList(i).PushedImageIndex > -1 Then
						P.Graphics.DrawImage(imgLst.Images(AList(i).PushedImageIndex), x + 2, y + 2, intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
					Else
						If AList(i).Enabled = False Then
							If AList(i).ImageIndex < imgLst.Images.Count AndAlso AList(i).ImageIndex > -1 Then
								Dim img As Image = imgLst.Images(AList(i).ImageIndex)
								' Scales the image to the button size minus a 2-pixel inset per
								' side, draws it greyed, and then disposes the temporary bitmap.
								Dim disImg As New Bitmap(img, intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
								ControlPaint.DrawImageDisabled(P.Graphics, disImg, x + 2, y + 2, Color.Gray)
								disImg.Dispose()
							End If
						Else
							If AList(i).ImageIndex < imgLst.Images.Count AndAlso AList(i).ImageIndex > -1 Then
								P.Graphics.DrawImage(imgLst.Images(AList(i).ImageIndex), x + 2, y + 2, intParent.ButtonSize.Width - 4, intParent.ButtonSize.Height - 4)
							End If
						End If
					End If
				End If
				If AList(i).Style = ToolBarButtonStyle.DropDownButton Then

					' The arrow fills the width beyond ButtonSize.Width, to the right of the image
					' area.
					ControlPaint.DrawComboButton(P.Graphics, x + intParent.ButtonSize.Width, y, AList(i).Width - intParent.ButtonSize.Width, intParent.ButtonSize.Height, ButtonState.Flat)
				End If
			End If
		Next
		pn.Dispose()
	End Sub

	''' <summary>
	''' Re-layout must happen before Change is raised so that handlers see the updated sizes.
	''' </summary>
	Protected Sub OnCollectionChange(ByVal sender As Object, ByVal e As EventArgs)
		UpdateButtons()
		RaiseEvent Change(Me, New EventArgs)
	End Sub
	''' <summary>
	''' Forwards the sender and args unchanged, unlike OnCollectionChange, which sends the band
	''' itself.
	''' </summary>
	Protected Sub OnChange(ByVal sender As Object, ByVal e As EventArgs)
		RaiseEvent Change(sender, e)
	End Sub

End Class
