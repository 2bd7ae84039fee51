Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports garviTor
Imports System.Math
Imports GraphicsObjects
Imports IMidRange

''' <summary>
''' Provides a Utility pane to handle the zoom and pan features
''' </summary>
Public MustInherit Class ZoomToolStripBase
    Inherits ToolStripUtilitiesBase
    ''' <summary>
    ''' Pixel position where the mouse went down; the float type keeps sub-pixel values.
    ''' </summary>
    Protected MousePos1 As PointF                       'Position at which mouse is pressed
    Protected ZoomRect As Rectangle                     'Zoom rectangle
    ''' <summary>
    ''' Boolean despite the int prefix; true while a mouse button is held.
    ''' </summary>
    Protected intMouseButtonIsPresseed As Boolean       'True if mouse is pressed
    ''' <summary>
    ''' Scratch reference, reused while building the toolbar, so after setup it holds the separator
    ''' and not a zoom button.
    ''' </summary>
    Protected CurrentTlBarBtn As ToolStripItem
    Protected TlBarBtnFreePan As ToolStripButton
    Protected TlBarBtnPlus As ToolStripButton
    Protected TlBarBtnMinus As ToolStripButton
    ''' <summary>
    ''' Protected, so subclasses can read or change it; starts at 1.3.
    ''' </summary>
    Protected intZoomFactor As Single = 1.3F

    ''' <summary>
    ''' Initialize runs before InitializeToolBar, so a subclass can prepare its state before the
    ''' buttons exist. Both are overridable and run before any derived constructor body.
    ''' </summary>
    Public Sub New(ByVal Visor2D As IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)
        Initialize()
        InitializeToolBar()
    End Sub

    Protected Overridable Sub Initialize()

    End Sub

    Protected Overridable Sub InitializeToolBar()
        ' 
        ' iniTBarZoom
        ' 

        ImgLst = New ImageList
        ImgLst.ImageSize = New Size(32, 32)
        ' Icons are embedded resources resolved against the runtime type, so each subclass's
        ' assembly and namespace must contain these icon names. Their order here fixes the
        ' ImageIndex values below, 0 to 4.
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomPlus.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomMinus.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomBack.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "ZoomFull.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "PanFree.ico"))
        Band = New ToolStrip()
        Band.ImageList = ImgLst
        Band.Name = "ZoomBand"

        ' 
        ' TlBarBtnPlus
        ' 

        TlBarBtnPlus = Band.Items.Add("", Nothing, AddressOf ZoomPlus)

        TlBarBtnPlus.ImageIndex = 0
        ' CheckOnClick makes the button a toggle; ZoomPlus, ZoomMinus and ToolBarMain_ButtonClick
        ' uncheck the other buttons so only one mode stays checked.
        TlBarBtnPlus.CheckOnClick = True
        TlBarBtnPlus.ToolTipText = "Zoom in to selected point"
        TlBarBtnPlus.Name = "ZoomPlus"

        ' 
        ' TlBarBtnMinus
        ' 

        TlBarBtnMinus = Band.Items.Add("", Nothing, AddressOf ZoomMinus)

        TlBarBtnMinus.ImageIndex = 1
        TlBarBtnMinus.ToolTipText = "Zoom out from selected point"
        TlBarBtnMinus.CheckOnClick = True
        TlBarBtnMinus.Name = "ZoomMinus"

        ' 
        ' ZoomPrevious
        ' 

        CurrentTlBarBtn = Band.Items.Add("", Nothing, AddressOf ZoomPrevious)

        CurrentTlBarBtn.ImageIndex = 2
        CurrentTlBarBtn.ToolTipText = "Zoom to previous area"
        CurrentTlBarBtn.Name = "ZoomPrevious"

        ' 
        ' ZoomFull
        ' 

        CurrentTlBarBtn = Band.Items.Add("", Nothing, AddressOf ZoomFull)

        CurrentTlBarBtn.ImageIndex = 3
        CurrentTlBarBtn.ToolTipText = "Zoom to full X and Y axis scale"
        CurrentTlBarBtn.Name = "ZoomFull"

        ' 
        ' Separator
        ' 

        CurrentTlBarBtn = New System.Windows.Forms.ToolStripSeparator()
        Band.Items.Add(CurrentTlBarBtn)

        ' 
        ' TlBarBtnFreePan
        ' 

        TlBarBtnFreePan = Band.Items.Add("")
        TlBarBtnFreePan.ImageIndex = 4
        TlBarBtnFreePan.CheckOnClick = True
        TlBarBtnFreePan.ToolTipText = "Free Pan"
        TlBarBtnFreePan.Name = "FreePan"
        ' The band shows only once it is added to the container's top panel.
        TlBar.TopToolStripPanel.Controls.Add(Band)
    End Sub

    Public Overridable Sub ZoomPlus(ByVal sender As Object, ByVal e As EventArgs)

        TlBarBtnMinus.Checked = False

    End Sub

    Public Overridable Sub ZoomMinus(ByVal sender As Object, ByVal e As EventArgs)

        TlBarBtnPlus.Checked = False

    End Sub

    ''' <summary>
    ''' Clears both zoom modes, leaving none of the zoom buttons checked.
    ''' </summary>
    Public Overridable Sub ZoomRegion(ByVal sender As Object, ByVal e As EventArgs)
        TlBarBtnPlus.Checked = False
        TlBarBtnMinus.Checked = False
    End Sub

    Public Overridable Sub ZoomPrevious(ByVal sender As Object, ByVal e As EventArgs)
        ' Undoes the last zoom through the visor.
        intVisor2D.Zoom(EZoomType.ZBack)

    End Sub

    Public Overridable Sub ZoomFullY(ByVal sender As Object, ByVal e As EventArgs)
        intVisor2D.Zoom(EZoomType.ZFullY)

    End Sub

    Public Overridable Sub ZoomFull(ByVal sender As Object, ByVal e As EventArgs)
        intVisor2D.Zoom(EZoomType.ZFullXY)
    End Sub

    Public Overridable Sub PanFree(ByVal sender As Object, ByVal e As EventArgs)
        ' Pans by a zero offset.
        intVisor2D.Pan(New PointF(0, 0))
    End Sub

    ''' <summary>
    ''' ItemClicked fires for every item on Band, including the push buttons, which match none of
    ''' the branches and leave the state unchanged.
    ''' </summary>
    Protected Overridable Sub ToolBarMain_ButtonClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles Band.ItemClicked

        If e.ClickedItem Is TlBarBtnPlus Then
            TlBarBtnMinus.Checked = False
            TlBarBtnFreePan.Checked = False
            ' Zoom modes always use the default cursor, so leaving free pan clears its hand
            ' cursor.
            intRenderCtl.Cursor = Cursors.Default
        ElseIf e.ClickedItem Is TlBarBtnMinus Then
            TlBarBtnPlus.Checked = False
            TlBarBtnFreePan.Checked = False
            intRenderCtl.Cursor = Cursors.Default
        ElseIf e.ClickedItem Is TlBarBtnFreePan Then
            TlBarBtnPlus.Checked = False
            TlBarBtnMinus.Checked = False
            ' CheckOnClick toggles the button after ItemClicked, so the hand cursor follows the
            ' state that this click turns on.
            If Not TlBarBtnFreePan.Checked Then
                intRenderCtl.Cursor = Cursors.Hand
            Else
                intRenderCtl.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)
        ' The rubber-band rectangle is drawn only in zoom-in mode, so ZoomRect is ignored
        ' otherwise.
        If TlBarBtnPlus.Checked Then 'then Zoom into             
            ' Drawn in the Graphics coordinates of the paint event, gray on a transparent
            ' background.
            ControlPaint.DrawFocusRectangle(p.Graphics, ZoomRect, Color.Gray, Color.Transparent)
        End If
    End Sub

    Protected Overridable Function CalcScaledDX(ByVal x1 As Integer, ByVal x2 As Integer) As Single

        ' Converts both pixel x values to axis units and subtracts them, so the result is x1's
        ' value minus x2's; it is positive when x1 maps to the larger axis value.
        Return CSng(intVisor2D.SInvCalcX(x1) - intVisor2D.SInvCalcX(x2))

    End Function

    Protected Overridable Function CalcScaledDY(ByVal y1 As Integer, ByVal y2 As Integer) As Single

        ' Same as CalcScaledDX along y; it gives y1's value minus y2's in axis units.
        Return CSng(intVisor2D.SInvCalcY(y1) - intVisor2D.SInvCalcY(y2))

    End Function

    Protected Overridable Function UCalcY(ByVal Y As Single) As Single
        ' TryCast returns Nothing for any other visor type, so the fallback branch handles plain
        ' visors.
        Dim v As VisorXYAdvanced = TryCast(intVisor2D, VisorXYAdvanced)
        If v IsNot Nothing Then
            If v.AutoScale Then
                ' Called through the VisorXYAdvanced reference, so that class's own UCalcYS binds
                ' here, not the interface member.
                Return CSng(v.UCalcYS(Y))
            Else
                ' When AutoScale is off, the call goes through the interface reference.
                Return CSng(intVisor2D.UCalcYS(Y))
            End If
        Else
            Return CSng(intVisor2D.UCalcYS(Y))

        End If
    End Function
End Class
''' <summary>
''' Three display modes; by default they number Always 0, WhenSelected 1, Never 2.
''' </summary>
Public Enum EShowOptions
    Always
    WhenSelected
    Never
End Enum
