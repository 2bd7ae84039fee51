' A Windows Forms toolbar control that sizes itself to fit its parent on the side it is docked to,
' and lays out a collection of bands end to end. The band collection is created in Initialize with
' a reference back to this control. The collection's Change event triggers a relayout, and its
' ButtonClick event is re-raised as the control's own event. Layout runs in two steps: OnResize
' sets the control's size and position from ButtonSize and the dock side, then UpdateBands places
' each band after the one before it. Painting draws the optional border first and then asks each
' band to draw itself.
Imports System.ComponentModel

<DefaultProperty("Bands"), CLSCompliant(True), DefaultEvent("ButtonClick"), Designer(GetType(BVToolBarDesigner))> Public Class BVToolBar

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Initialize()
        ' The first resize and band layout are deferred to Load, because OnResize only sizes
        ' against the parent when Parent is set.
        AddHandler Me.Load, AddressOf BVToolBar_Load
    End Sub

    Protected WithEvents AList As BVToolBarBandCollection

    ''' <summary>
    ''' Upper limit in pixels for each dimension of ButtonSize; the setter ignores any size that is
    ''' larger.
    ''' </summary>
    Protected intMaxButtonLenght As Integer = 60
    Protected intBrush As SolidBrush
    Protected imgLst As ImageList

    Public Event ButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
    Public Event ButtonDropDown(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)


    Private Sub BVToolBar_Load(ByVal sender As Object, ByVal e As EventArgs)
        OnResize(e)
        UpdateBands()
    End Sub

    Protected Overridable Sub Initialize()
        ' AList is declared WithEvents, so the Handles clauses on OnCollectionChange and
        ' OnButtonClick are attached once this assignment runs.
        AList = New BVToolBarBandCollection(Me)

        imgLst = New ImageList
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        Me.BackColor = Color.White

        ' The brush takes BackColor as it is at this point, which is white; later BackColor
        ' changes are not copied into it.
        intBrush = New SolidBrush(BackColor)

        Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ' MyBase.Dock is set directly, which bypasses the overridden setter's guard and relayout,
        ' since there is no parent yet to size against.
        MyBase.Dock = DockStyle.Top
    End Sub

    Public ReadOnly Property Bands() As BVToolBarBandCollection
        Get
            Bands = AList
        End Get
    End Property

    Public Property ImageList() As ImageList
        Get
            ImageList = imgLst
        End Get
        Set(ByVal Value As ImageList)
            imgLst = Value
            Me.Refresh()
        End Set
    End Property

    Private intAppearance As ToolBarAppearance
    Public Property Appearance() As ToolBarAppearance
        Get
            Appearance = intAppearance
        End Get
        Set(ByVal Value As ToolBarAppearance)
            intAppearance = Value
            Me.Refresh()
        End Set
    End Property

    Private intAutoSize As Boolean
    Public Overrides Property AutoSize() As Boolean
        Get
            AutoSize = intAutoSize
        End Get
        Set(ByVal Value As Boolean)
            intAutoSize = Value
        End Set
    End Property

    Private intButtonSize As Size
    Public Property ButtonSize As Size
        Get
            Return intButtonSize
        End Get
        Set(ByVal Value As Size)
            ' A rejected size leaves the old value unchanged, with no error. For example, 24x24 is
            ' accepted but 64x24 is ignored. The resize runs before UpdateBands so the bands are
            ' placed against the new thickness.
            If Value.Width <= intMaxButtonLenght AndAlso Value.Height <= intMaxButtonLenght Then
                intButtonSize = Value
                OnResize(New System.EventArgs())
                UpdateBands()
                Me.Refresh()
            End If
        End Set
    End Property

    Private intDivider As Boolean
    Public Property Divider() As Boolean
        Get
            Divider = intDivider
        End Get
        Set(ByVal Value As Boolean)
            intDivider = Value
            Me.Refresh()
        End Set
    End Property

    Private intBorderStyle As BorderStyle
    Public Property BorderStyle() As BorderStyle
        Get
            BorderStyle = intBorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            intBorderStyle = Value
            Me.Refresh()
        End Set
    End Property

    Public Overrides Property Dock As DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(ByVal value As DockStyle)
            ' The Static flag belongs to this instance and blocks re-entry if setting Anchor or
            ' MyBase.Dock leads back into this setter.
            Static mbIsInDockChangeTest As Boolean
            If mbIsInDockChangeTest Then Exit Property
            mbIsInDockChangeTest = True
            ' Fill, None and the current dock value are all ignored, so the control stays on its
            ' old side.
            If MyBase.Dock <> value AndAlso value <> DockStyle.Fill AndAlso value <> DockStyle.None Then
                If value = DockStyle.Top Then
                    Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                ElseIf value = DockStyle.Left Then
                    Me.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom
                ElseIf value = DockStyle.Right Then
                    Me.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
                ElseIf value = DockStyle.Bottom Then
                    Me.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
                End If
                MyBase.Dock = value
                OnResize(New System.EventArgs)
                UpdateBands()
            End If
            mbIsInDockChangeTest = False
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' This guard is needed because setting Height, Width or Location raises resize again,
        ' which would otherwise recurse.
        Static mbIsInResizeTest As Boolean
        If mbIsInResizeTest Then Exit Sub
        mbIsInResizeTest = True
        If Not Me.Parent Is Nothing Then
            If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                ' Thickness is the button size plus 4 pixels. For example, a 24x24 ButtonSize
                ' docked Top gives a height of 28 and the parent's full width.
                Me.Height = intButtonSize.Height + 4
                Me.Width = Me.Parent.Width
                If MyBase.Dock = DockStyle.Top Then
                    Me.Location = New Point(0, 0)
                Else
                    If TypeOf Me.Parent Is Form Then
                        ' For a Form, ClientSize is used so the title bar and borders are not
                        ' counted, and 1 pixel is left below the bar.
                        Me.Location = New Point(0, DirectCast(Me.Parent, Form).ClientSize.Height - Me.Height - 1)
                    Else
                        Me.Location = New Point(0, Me.Parent.Height - Me.Height - 1)
                    End If
                End If
            ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                Me.Width = intButtonSize.Width + 4
                If TypeOf Me.Parent Is Form Then
                    Me.Height = DirectCast(Me.Parent, Form).ClientSize.Height
                Else
                    Me.Height = Me.Parent.Height
                End If
                If MyBase.Dock = DockStyle.Left Then
                    Me.Location = New Point(0, 0)
                Else
                    Me.Location = New Point(Me.Parent.Width - Me.Width - 7, 0)
                End If
            End If
        End If

        ' AutoSize reapplies the thickness even when there is no parent, though it sets no
        ' position.
        If intAutoSize Then
            If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                Me.Height = intButtonSize.Height + 4
            ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                Me.Width = intButtonSize.Width + 4
            End If
        End If
        ' The flag is cleared before the base call, so handlers of the Resize event can start a
        ' new sizing pass.
        mbIsInResizeTest = False
        MyBase.OnResize(e)
    End Sub

    Protected Sub OnCollectionChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles AList.Change
        UpdateBands()
    End Sub

    Protected Sub OnButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs) Handles AList.ButtonClick
        RaiseEvent ButtonClick(sender, e)
    End Sub

    Protected Sub UpdateBands()
        Dim x As Integer
        Dim y As Integer

        Dim i As Integer
        ' Only the coordinate along the dock direction advances; the other stays at 1. For
        ' example, docked Top with band 0 at (1,1) and width 50, band 1 goes to (51,1). When band
        ' i-1 is hidden, x and y keep its position, so band i takes the hidden band's slot.
        For i = 0 To Bands.Count - 1
            If i = 0 Then
                x = 1
                y = 1
            Else
                If Bands(i - 1).Visible Then
                    If MyBase.Dock = DockStyle.Top Or MyBase.Dock = DockStyle.Bottom Then
                        x = Bands(i - 1).Location.X + Bands(i - 1).Width
                    ElseIf MyBase.Dock = DockStyle.Left Or MyBase.Dock = DockStyle.Right Then
                        y = Bands(i - 1).Location.Y + Bands(i - 1).Height
                    End If
                End If
            End If
            Bands(i).Location = New Point(x, y)
        Next
    End Sub

    Protected intThumbSize As Size
    Protected Overridable Sub Redraw(ByVal sender As Object, ByVal P As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim i As Integer


        ' The border is inset by 1 pixel on the left and top and is drawn before the bands, so
        ' bands draw over it where they overlap.
        If intBorderStyle = BorderStyle.FixedSingle Then
            ControlPaint.DrawBorder3D(P.Graphics, 1, 1, Me.Width - 2, Me.Height - 1, Border3DStyle.RaisedOuter)
        ElseIf intBorderStyle = BorderStyle.Fixed3D Then
            ControlPaint.DrawBorder(P.Graphics, New Rectangle(1, 1, Me.Width - 2, Me.Height - 1), ControlPaint.Dark(Me.BackColor), ButtonBorderStyle.Outset)
        End If

        ' Each band draws itself in collection order with the same Graphics, so a later band
        ' paints over an earlier one.
        For i = 0 To AList.Count - 1
            AList.Item(i).Redraw(sender, P)
        Next i
    End Sub

End Class
