' Holds one toolbar button's state: style, image indices, pushed state, text, tooltip and an
' optional drop-down menu. The band reads this state to lay out, hit-test and paint the button.
' The ImageIndex, PushedImageIndex, Pushed and Style setters refresh the parent toolbar only when
' the value actually changes; Text, ToolTipText, PartialPush and DropDownMenu are stored without a
' refresh. Each instance takes a per-type number from Identificable as its Index. The event
' argument that carries the clicked button is defined here too.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports garviTor

<DesignTimeVisible(False), CLSCompliant(True), Designer("BVToolBarButtonDesigner")> _
Partial Public Class BVToolBarButton
	Inherits BVToolBarObjectBase
	Protected intDropDownMenu As Menu
	Protected intImageIndex As Integer
	Protected intPushedImageIndex As Integer
	Protected intPartialPush As Boolean
	Protected intPushed As Boolean
	Protected intStyle As ToolBarButtonStyle
	Protected intText As String
	Protected intToolTipText As String
	''' <summary>
	''' Shared, so every new button replaces it; the per-instance number is kept in intIdint.
	''' </summary>
	Protected Shared intId As Identificable
	Protected intIdint As Integer

	Public Sub New()
		Initialize()
		' Runs after Initialize so that intIdint is already set when it is appended to the type
		' name.
		intName = Me.GetType().ToString & intIdint
	End Sub
	Public Sub New(ByVal Name As String)
		' Name is assigned before Initialize; this path builds no number-based name.
		Me.Name = Name
		Initialize()
	End Sub

	Private Sub Initialize()
		intId = New Identificable(Me.GetType().ToString())
		intIdint = Identificable.Count(Me.GetType().ToString())
		' -1 means no image; the band draws nothing for any index outside the image list.
		intImageIndex = -1
		intPushedImageIndex = -1
		intStyle = ToolBarButtonStyle.PushButton
	End Sub

	Public Property DropDownMenu() As Menu
		Get
			Return intDropDownMenu
		End Get
		Set(ByVal Value As Menu)
			intDropDownMenu = Value
		End Set
	End Property
	Public Property ImageIndex() As Integer
		Get
			Return intImageIndex
		End Get
		Set(ByVal newVal As Integer)
			' Skips the refresh when the value is unchanged, which avoids needless repaints.
			If intImageIndex <> newVal Then
				intImageIndex = newVal
				If Not intParent Is Nothing Then intParent.Refresh()
			End If
		End Set
	End Property
	Public Property PushedImageIndex() As Integer
		Get
			Return intPushedImageIndex
		End Get
		Set(ByVal newVal As Integer)
			If intPushedImageIndex <> newVal Then
				intPushedImageIndex = newVal
				If Not intParent Is Nothing Then intParent.Refresh()
			End If
		End Set
	End Property
	Public Property PartialPush() As Boolean
		Get
			Return intPartialPush
		End Get
		Set(ByVal newVal As Boolean)
			intPartialPush = newVal
		End Set
	End Property
	Public Property Pushed() As Boolean
		Get
			Return intPushed
		End Get
		Set(ByVal paramVal As Boolean)
			Dim newVal As Boolean = paramVal
			If intPushed <> newVal Then
				intPushed = newVal
				If Not intParent Is Nothing Then intParent.Refresh()
			End If
		End Set
	End Property
	Public Property Style() As ToolBarButtonStyle
		Get
			Return intStyle
		End Get
		Set(ByVal paramVal As ToolBarButtonStyle)
			Dim newVal As ToolBarButtonStyle = paramVal
			If intStyle <> newVal Then
				intStyle = newVal
				If Not intParent Is Nothing Then intParent.Refresh()
			End If
		End Set
	End Property
	<Browsable(False)> _
	Public ReadOnly Property Index() As Integer
		Get
			Return intIdint
		End Get
	End Property
	Public Property Text() As String
		Get
			Return intText
		End Get
		Set(ByVal newVal As String)
			intText = newVal
		End Set
	End Property
	Public Property ToolTipText() As String
		Get
			Return intToolTipText
		End Get
		Set(ByVal newVal As String)
			intToolTipText = newVal
		End Set
	End Property
	<Browsable(False)> _
	Public Overrides Property Location() As Point
		Get
			Return intRec.Location
		End Get
		Set(ByVal Value As Point)
			intRec.Location = Value
		End Set
	End Property
	<Browsable(False)> _
	Public ReadOnly Property Width() As Integer
		Get
			Return intRec.Width
		End Get
	End Property
	<Browsable(False)> _
	Public ReadOnly Property Height() As Integer
		Get
			Return intRec.Height
		End Get
	End Property

	''' <summary>
	''' Paints the whole rectangle as a raised or inactive button; the band's Redraw paints its
	''' buttons itself and does not call this.
	''' </summary>
	Public Overrides Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs)
		If intEnabled Then
			ControlPaint.DrawButton(P.Graphics, intRec, ButtonState.All)
		Else
			ControlPaint.DrawButton(P.Graphics, intRec, ButtonState.Inactive)
		End If
	End Sub
End Class

''' <summary>
''' Carries the button that a press landed on to ButtonClick handlers.
''' </summary>
<CLSCompliant(True)> _
Public Class BVToolBarButtonClickEventArgs
	Private intButton As BVToolBarButton
	Public Sub New(ByVal Button As BVToolBarButton)
		intButton = Button
	End Sub
	Public Property Button() As BVToolBarButton
		Get
			Return intButton
		End Get
		Set(ByVal newVal As BVToolBarButton)
			intButton = newVal
		End Set
	End Property
End Class
