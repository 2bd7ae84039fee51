' Builds a zoom tool strip for a visor and turns mouse input on the visor's render control into
' zooms and pans. Four latching buttons pick the mouse mode: zoom in at a point, zoom out at a
' point, zoom to a dragged area, or free pan. Clicking any one of them unchecks the other three,
' while Previous, Full Y and Full act once per click. Two combo boxes take typed X and Y ranges,
' parse them with RangeF.Parse, apply them to the visor and keep a six-entry history. When the
' visor changes, OnVisorChange writes its current ranges back into the boxes on the UI thread.
Option Strict On

Imports CYSANEX.Math
Imports GraphicsObjects
Imports garviTor
Imports System.Drawing
Imports System.Windows.Forms

Public Class ZoomToolStrip
    Inherits ZoomToolStripBase

#Region " Member variables "
    ''' <summary>
    ''' First corner of an area zoom in data units, taken at mouse down.
    ''' </summary>
    Protected ZoomR As PointF
    Protected TlBarBtnArea As ToolStripButton
    Protected WithEvents TlBarTextBoxXRange As ToolStripComboBox
    Protected WithEvents TlBarTextBoxYRange As ToolStripComboBox

    Protected intPanFactor As Single = 0.001F
#End Region

#Region " Constructors "
    Public Sub New(ByVal Visor2D As IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)
    End Sub
#End Region

#Region " ToolBar definition "
    Protected Overrides Sub InitializeToolBar()

        'initializes toobar definition
        ImgLst = New ImageList
        ' Image indices below follow the order in which icons are added here, 0 for ZoomPlus
        ' through 6 for PanFree.
        ImgLst.ImageSize = New System.Drawing.Size(32, 32)
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomPlus.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomMinus.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomArea.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomBack.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomFullY.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomFull.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "PanFree.ico"))

        Band = New ToolStrip

        With Band
            .ImageList = ImgLst
            .Visible = True
            .Name = "ZoomBand"
        End With

        'default zoom band
        TlBarBtnPlus = CType(Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomPlus)), ToolStripButton)
        TlBarBtnPlus.ImageIndex = 0
        TlBarBtnPlus.ToolTipText = "Zoom in to selected point"
        ' CheckOnClick makes the mode buttons latch; Previous, Full Y and Full below lack it and
        ' act once per click.
        TlBarBtnPlus.CheckOnClick = True
        TlBarBtnPlus.Name = "ZoomPlus"

        TlBarBtnMinus = CType(Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomMinus)), ToolStripButton)
        TlBarBtnMinus.ImageIndex = 1
        TlBarBtnMinus.ToolTipText = "Zoom out from selected point"
        TlBarBtnMinus.CheckOnClick = True
        TlBarBtnMinus.Name = "ZoomMinus"

        TlBarBtnArea = CType(Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomRegion)), ToolStripButton)
        TlBarBtnArea.ImageIndex = 2
        TlBarBtnArea.ToolTipText = "Zoom selected Area"
        TlBarBtnArea.CheckOnClick = True
        TlBarBtnArea.Name = "ZoomArea"

        ' CurrentTlBarBtn is reused for each one-shot button, so after setup it refers to
        ' ZoomFull.
        CurrentTlBarBtn = Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomPrevious))
        CurrentTlBarBtn.ImageIndex = 3
        CurrentTlBarBtn.ToolTipText = "Zoom to previous area"
        CurrentTlBarBtn.Name = "ZoomPrevious"

        CurrentTlBarBtn = Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomFullY))
        CurrentTlBarBtn.ImageIndex = 4
        CurrentTlBarBtn.ToolTipText = "Zoom to full Y axis scale"
        CurrentTlBarBtn.Name = "ZoomFullY"

        CurrentTlBarBtn = Band.Items.Add("", Nothing, New EventHandler(AddressOf ZoomFull))
        CurrentTlBarBtn.ImageIndex = 5
        CurrentTlBarBtn.ToolTipText = "Zoom to full X and Y axis scale"
        CurrentTlBarBtn.Name = "ZoomFull"

        Band.Items.Add(New ToolStripSeparator)

        ' These combo boxes serve both as text entry and as a history of applied ranges; see
        ' EnqueueX.
        TlBarTextBoxXRange = New ToolStripComboBox
        TlBarTextBoxXRange.Text = ""
        TlBarTextBoxXRange.ToolTipText = "X Range"
        Band.Items.Add(TlBarTextBoxXRange)

        TlBarTextBoxYRange = New ToolStripComboBox
        TlBarTextBoxYRange.Text = ""
        TlBarTextBoxYRange.ToolTipText = "Y Range"
        Band.Items.Add(TlBarTextBoxYRange)

        Band.Items.Add(New ToolStripSeparator)

        ' Has no click handler of its own; its checked state is read in OnRenderControl_MouseMove.
        TlBarBtnFreePan = New ToolStripButton()
        TlBarBtnFreePan.ImageIndex = 6
        TlBarBtnFreePan.ToolTipText = "Free Pan"
        TlBarBtnFreePan.Name = "FreePan"
        TlBarBtnFreePan.CheckOnClick = True
        Band.Items.Add(TlBarBtnFreePan)

        TlBar.TopToolStripPanel.Controls.Add(Band)

    End Sub

#End Region

#Region " Private procedures "
    Protected Overrides Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Pixel position converted to data coordinates, used as the zoom centre or the first area
        ' corner.
        Dim point As New PointF(CSng(intVisor2D.SInvCalcX(e.X)), CSng(intVisor2D.SInvCalcY(e.Y)))
        MousePos1 = e.Location
        intMouseButtonIsPresseed = True
        If TlBarBtnArea.Checked Then
            ' First corner; MouseUp takes the second from the visor's cursor.
            ZoomR = point
            ZoomRect = New Rectangle(e.X, e.Y, 0, 0)
        ElseIf TlBarBtnPlus.Checked Then
            ' Zooms in by intZoomFactor about the clicked point; zoom out passes the reciprocal,
            ' so with a factor of 2 it passes 0.5.
            intVisor2D.Zoom(intZoomFactor, point)
        ElseIf TlBarBtnMinus.Checked Then
            intVisor2D.Zoom(1 / intZoomFactor, point)
        End If
    End Sub

    Protected Overrides Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Tracks the button state on every move, which also clears the flag after release, as
        ' MouseUp does not.
        intMouseButtonIsPresseed = (e.Button <> MouseButtons.None)
        If Not intMouseButtonIsPresseed Then Exit Sub
        If TlBarBtnArea.Checked Then
            ' Normalises the band so it has positive size whichever way the drag goes: a press at
            ' (50, 80) with the pointer at (20, 100) gives x 20, y 80, width 30, height 20.
            ZoomRect = New Rectangle(CInt(Math.Min(MousePos1.X, e.X)), CInt(Math.Min(MousePos1.Y, e.Y)), _
                                     CInt(Math.Abs(e.X - MousePos1.X)), CInt(Math.Abs(e.Y - MousePos1.Y)))
            ' Asks the control to repaint for the band's new size.
            intRenderCtl.Refresh()
        ElseIf TlBarBtnFreePan.Checked Then
            ' The view's centre moves against the hand, so the plot follows the mouse.
            intVisor2D.Pan(New PointF(intVisor2D.XRange.Center + CalcScaledDX(CInt(MousePos1.X), e.X), _
                                      intVisor2D.YRange.Center + CalcScaledDY(CInt(MousePos1.Y), e.Y)))
            ' Resetting the anchor on each step makes the pan incremental.
            MousePos1 = e.Location
        End If
    End Sub

    Protected Overrides Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If TlBarBtnArea.Checked Then
            'we must finish zoom by area
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The second corner comes from the visor's cursor position: cursor 1 for the left
                ' button, cursor 2 for the right. Other buttons zoom nothing but still end area
                ' mode below.
                intVisor2D.Zoom(ZoomR, intVisor2D.Cursor1Position)
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                intVisor2D.Zoom(ZoomR, intVisor2D.Cursor2Position)
            End If
            ' Area zoom is one-shot: the button is unchecked and the cross cursor cleared after
            ' each release.
            TlBarBtnArea.Checked = False
            intRenderCtl.Cursor = System.Windows.Forms.Cursors.Default
            intVisor2D.Refresh()
        End If
    End Sub

    Protected Overrides Sub ToolBarMain_ButtonClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If CType(e.ClickedItem, Object) Is TlBarBtnArea Then
            TlBarBtnPlus.Checked = False
            TlBarBtnMinus.Checked = False
            TlBarBtnFreePan.Checked = False
            ' ItemClicked comes before CheckOnClick toggles the button, so Checked still holds
            ' the state before this click.
            If Not TlBarBtnArea.Checked Then
                intRenderCtl.Cursor = Cursors.Cross
            Else
                intRenderCtl.Cursor = Cursors.Default
            End If
            Exit Sub
        End If
        ' Plus and Minus set the default cursor whether they are being switched on or off.
        If CType(e.ClickedItem, Object) Is TlBarBtnPlus Then
            TlBarBtnArea.Checked = False
            TlBarBtnMinus.Checked = False
            TlBarBtnFreePan.Checked = False
            intRenderCtl.Cursor = Cursors.Default
            Exit Sub
        End If
        If CType(e.ClickedItem, Object) Is TlBarBtnMinus Then
            TlBarBtnPlus.Checked = False
            TlBarBtnArea.Checked = False
            TlBarBtnFreePan.Checked = False
            intRenderCtl.Cursor = Cursors.Default
            Exit Sub
        End If
        If CType(e.ClickedItem, Object) Is TlBarBtnFreePan Then
            TlBarBtnPlus.Checked = False
            TlBarBtnArea.Checked = False
            TlBarBtnMinus.Checked = False

            ' As with the area button, this reads the state before the toggle, so Hand is shown
            ' when pan is being switched on.
            If Not TlBarBtnFreePan.Checked Then
                intRenderCtl.Cursor = Cursors.Hand
            Else
                intRenderCtl.Cursor = Cursors.Default
            End If
            Exit Sub
        End If
    End Sub
#End Region

#Region " Public procedures "
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

        ' The rubber band is drawn only while area mode is on and a button is held.
        If TlBarBtnArea.Checked And intMouseButtonIsPresseed Then
            ControlPaint.DrawFocusRectangle(p.Graphics, ZoomRect, Color.Gray, Color.Transparent)
            Exit Sub
        End If
        If TlBarBtnPlus.Checked Then
            ControlPaint.DrawFocusRectangle(p.Graphics, ZoomRect, Color.Gray, Color.Transparent)
        End If

    End Sub
#End Region

#Region " Handle control at keydown and selectedindexchanged "


    Private Sub TlBarTextBoxXRange_KeyDown(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyEventArgs) Handles TlBarTextBoxXRange.KeyDown
        ' Enter applies the typed text; an unparsable entry leaves both the axis and the history
        ' unchanged.
        If e.KeyCode = Keys.Enter Then
            ChangeXRange(TlBarTextBoxXRange.Text)
        End If
    End Sub

    Private Sub TlBarTextBoxYRange_KeyDown(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.KeyEventArgs) Handles TlBarTextBoxYRange.KeyDown
        If e.KeyCode = Keys.Enter Then
            ChangeYRange(TlBarTextBoxYRange.Text)
        End If
    End Sub

    Private Sub TlBarTextBoxXRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlBarTextBoxXRange.SelectedIndexChanged
        ' Fires when a history entry is picked and re-applies it; since that entry is already
        ' listed, EnqueueX adds nothing.
        ChangeXRange(TlBarTextBoxXRange.Text)
    End Sub

    Private Sub TlBarTextBoxYRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TlBarTextBoxYRange.SelectedIndexChanged
        ChangeYRange(TlBarTextBoxYRange.Text)
    End Sub

#End Region

#Region " Overrides "

    Protected Overrides Sub OnVisorChange()
        MyBase.OnVisorChange()
        If intVisor2D Is Nothing Then Exit Sub
        ' Off the UI thread, the method re-runs itself through Invoke, which waits for it; that
        ' second run calls MyBase.OnVisorChange again, now on the UI thread.
        If TlBar.InvokeRequired Then
            TlBar.Invoke(New BasicDelegate(AddressOf Me.OnVisorChange))
        Else
            TlBarTextBoxXRange.Text = intVisor2D.XRange.ToString(True)
            TlBarTextBoxYRange.Text = intVisor2D.YRange.ToString(True)
        End If
    End Sub

#End Region


    Private Sub ChangeXRange(ByVal Range As String)
        Dim tmp As RangeF

        ' Parse reports success rather than throwing, so bad text is ignored.
        If RangeF.Parse(Range, tmp) Then
            intVisor2D.XRange = tmp
            EnqueueX(Range)
        End If
    End Sub

    Private Sub ChangeYRange(ByVal Range As String)
        Dim tmp As RangeF

        If RangeF.Parse(Range, tmp) Then
            intVisor2D.YRange = tmp
            EnqueueY(Range)
        End If
    End Sub

    ''' <summary>
    ''' Duplicates are skipped by exact string match and keep their place; when six entries are held
    ''' the oldest is dropped first, so a-f plus g leaves b-g.
    ''' </summary>
    Private Sub EnqueueX(ByVal Item As String)

        If TlBarTextBoxXRange.Items.Contains(Item) Then Exit Sub
        If TlBarTextBoxXRange.Items.Count = 6 Then
            TlBarTextBoxXRange.Items.RemoveAt(0)
        End If
        TlBarTextBoxXRange.Items.Add(Item)

    End Sub
    ''' <summary>
    ''' The same six-entry history as EnqueueX, for the Y box.
    ''' </summary>
    Private Sub EnqueueY(ByVal Item As String)

        If TlBarTextBoxYRange.Items.Contains(Item) Then Exit Sub
        If TlBarTextBoxYRange.Items.Count = 6 Then
            TlBarTextBoxYRange.Items.RemoveAt(0)
        End If
        TlBarTextBoxYRange.Items.Add(Item)

    End Sub

End Class
