' Provides a root-locus toolbar for a complex-plane visor: the user chooses a Laplace function,
' assigns it as the forward or feedback transfer of the active root locus, and then computes and
' shows the locus. When the matching toggles are checked, mouse clicks on the visor insert new
' singularities into the selected Laplace function or move the selected one. Every click position
' passes through GridBase conversion, except in the mouse-down move. The Get Root Locus button is
' enabled only while both transfers are set, and each property setter or click that changes a
' transfer recomputes that state.
Imports System.ComponentModel
Imports CYSANEX.Math
Imports CYSANEX.TopLevel
Imports MidRange

Public Class RLStripToolBar
    Inherits ToolStripUtilitiesBase


#Region "Interface Variables"
    'Declare the objects that are in the menu Tool Bar
    Protected ZoomR As PointF
    ''' <summary>
    ''' Added to the band but kept hidden; it has no click handling in this class.
    ''' </summary>
    Protected TlBarBtnArea As ToolStripButton
    Protected RL As Laplace.RootLocusBase
    ''' <summary>
    ''' Keeps every root locus made by CreateNewRootLocus; RL is always the most recently created
    ''' one unless SelectedRootLocus replaces it.
    ''' </summary>
    Protected Alist As New List(Of CYSANEX.TopLevel.Laplace.RootLocusBase)
    Protected TlBarBtnAllowInsertion As ToolStripButton
    Protected TlBarBtnAddAmp As ToolStripButton
    Protected TlBarBtnAddBeta As ToolStripButton
    Protected TlBarBtnMoveSing As ToolStripButton
    Protected TlBarBtnGetRL As ToolStripButton
    Protected TlBarBtnConjugate As ToolStripButton
    Protected Grid As GridBase
    Protected LapObj As Laplace.LaplaceFunction
    ''' <summary>
    ''' The singularity that mouse moves and Remove act on; Add clears it after each insertion.
    ''' </summary>
    Protected SelectedSing As Singularity
#End Region

#Region "Initialize RootLocus Tool Bar"
    Public Sub New(ByVal Visor2D As GraphicsObjects.VisorComplexPlain, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D, TlBar)
        ' The grid must exist before InitializeToolBar because the grid buttons' tooltips read
        ' Grid.XSpace; RL must exist before any property setter dereferences it.
        Grid = New GridBase(intVisor2D.XRange.dx, intVisor2D.YRange.dx, 100)
        CreateNewRootLocus()
        InitializeToolBar()
        ' Left clicks reach CaptureClick only while the insertion toggle is checked.
        AddHandler Visor2D.MouseDown, AddressOf CaptureClick
    End Sub

    Protected Overridable Sub InitializeToolBar()
        ' Replaces any inherited image list with a fresh 32×32 one, so the indexes used below
        ' refer only to these eight icons.
        ImgLst = New ImageList
        ImgLst.ImageSize = New Size(32, 32)
        ImgLst.Images.Add(New Icon(Me.GetType, "PolosConj.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "InsertPole.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "MovePole.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "GridLarge.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "gridSmall.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "AR-Amp.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "AR-Beta.ico"))
        ImgLst.Images.Add(New Icon(Me.GetType, "GetRL.ico"))
        Band = New ToolStrip
        Band.Name = "SingularityInsertionBand"
        Band.ImageList = ImgLst
        ' The Add, Beta and Get buttons have no individual click handlers; all three are handled
        ' centrally through Band.ItemClicked in ToolBarMain_ButtonClick.
        TlBarBtnAddAmp = New ToolStripButton
        TlBarBtnAddAmp.ImageIndex = 5
        TlBarBtnAddAmp.Enabled = False
        TlBarBtnAddAmp.ToolTipText = "Add Selected Laplace Function like Forward Transfer"
        Band.Items.Add(TlBarBtnAddAmp)
        TlBarBtnAddBeta = New ToolStripButton
        TlBarBtnAddBeta.ImageIndex = 6
        TlBarBtnAddBeta.Enabled = False
        TlBarBtnAddBeta.ToolTipText = "Add Selected Laplace Function like Reverse Beta Transfer"
        Band.Items.Add(TlBarBtnAddBeta)
        TlBarBtnGetRL = New ToolStripButton
        TlBarBtnGetRL.ImageIndex = 7
        TlBarBtnGetRL.Enabled = False
        TlBarBtnGetRL.ToolTipText = "Get the Root Locus for the pair of Laplace Functions"
        Band.Items.Add(TlBarBtnGetRL)
        Band.Items.Add(New ToolStripSeparator)
        TlBarBtnConjugate = New ToolStripButton
        TlBarBtnConjugate.ImageIndex = 0
        TlBarBtnConjugate.CheckOnClick = True
        TlBarBtnConjugate.ToolTipText = "Insert Complex Conjugate Singularity"
        Band.Items.Add(TlBarBtnConjugate)
        TlBarBtnAllowInsertion = New ToolStripButton
        TlBarBtnAllowInsertion.ImageIndex = 1
        TlBarBtnAllowInsertion.ToolTipText = "Allow Singularity Insertion"
        TlBarBtnAllowInsertion.CheckOnClick = True
        Band.Items.Add(TlBarBtnAllowInsertion)
        TlBarBtnMoveSing = New ToolStripButton
        TlBarBtnMoveSing.ImageIndex = 2
        TlBarBtnMoveSing.ToolTipText = "Move Singularity"
        TlBarBtnMoveSing.CheckOnClick = True
        Band.Items.Add(TlBarBtnMoveSing)
        Band.Items.Add(New ToolStripSeparator)
        Dim NewBtn As ToolStripButton = Band.Items.Add("", Nothing, AddressOf GridUp)
        NewBtn.ImageIndex = 3
        ' The tooltip text holds the spacing at creation time; GridUp and GridDown do not update
        ' it.
        NewBtn.ToolTipText = "Grid Up, Setted to " & Grid.XSpace
        NewBtn = Band.Items.Add("", Nothing, AddressOf GridDown)
        NewBtn.ImageIndex = 4
        NewBtn.ToolTipText = "Grid Down, Setted to " & Grid.XSpace
        TlBarBtnArea = Band.Items.Add("")
        TlBarBtnArea.Visible = False
        TlBarBtnArea.ToolTipText = "Zoom Area"
        TlBar.TopToolStripPanel.Controls.Add(Band)
    End Sub
#End Region

#Region "Rootlocus Properties"

    ReadOnly Property RootLocuses As ICollection(Of Laplace.RootLocusBase)
        Get
            ' ToArray returns a new array, so callers cannot add or remove entries in Alist
            ' through this collection.
            Return Alist.ToArray
        End Get
    End Property

    Property SelectedRootLocus() As Laplace.RootLocusBase
        Get
            Return RL
        End Get

        Set(ByVal Value As Laplace.RootLocusBase)
            RL = Value
        End Set
    End Property

    Property SelectedSingularity() As Singularity
        Get
            Return SelectedSing
        End Get

        Set(ByVal Value As Singularity)
            SelectedSing = Value
        End Set
    End Property

    Property LaplaceSelectedObject() As Laplace.LaplaceFunction

        Get
            Return LapObj
        End Get

        Set(ByVal Value As Laplace.LaplaceFunction)

            LapObj = Value
            If LapObj Is Nothing Then
                TlBarBtnAddAmp.Enabled = False
                TlBarBtnAddBeta.Enabled = False
            ElseIf RL.LaplaceDirectObject Is LapObj OrElse RL.LaplaceFeedbackObject Is LapObj Then
                TlBarBtnAddAmp.Enabled = False
                TlBarBtnAddBeta.Enabled = False
            Else
                TlBarBtnAddAmp.Enabled = True
                TlBarBtnAddBeta.Enabled = True
            End If

        End Set

    End Property

    Property LaplaceDirectObject() As Laplace.LaplaceFunction

        Get
            Return RL.LaplaceDirectObject
        End Get

        Set(ByVal Value As Laplace.LaplaceFunction)

            RL.LaplaceDirectObject = Value

            ' Get Root Locus needs both transfers; clearing either one disables it again.
            If RL.LaplaceDirectObject IsNot Nothing AndAlso _
                RL.LaplaceFeedbackObject IsNot Nothing Then
                TlBarBtnGetRL.Enabled = True
            Else
                TlBarBtnGetRL.Enabled = False
            End If

        End Set

    End Property

    Public Property LaplaceFeedbackObject() As Laplace.LaplaceFunction

        Get
            Return RL.LaplaceFeedbackObject
        End Get

        Set(ByVal Value As Laplace.LaplaceFunction)

            RL.LaplaceFeedbackObject = Value

            If RL.LaplaceDirectObject IsNot Nothing AndAlso _
                RL.LaplaceFeedbackObject IsNot Nothing Then
                TlBarBtnGetRL.Enabled = True
            Else
                TlBarBtnGetRL.Enabled = False
            End If

        End Set

    End Property

#End Region

#Region "RootLocus Methods"

    Public Sub GetRootLocus()
        RL.CalcRootLocus()
    End Sub

#End Region

#Region "Interface X-Y Variables"
    Protected Overrides Sub OnRenderControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If SelectedSing IsNot Nothing Then
            If TlBarBtnMoveSing.Checked Then 'Move Singularity 
                If SelectedSing.IsConjugated Then
                    ' During mouse-down the raw cursor coordinates are used, so the singularity
                    ' follows the cursor; a non-conjugated singularity is kept on the real axis
                    ' with its imaginary part set to 0.
                    SelectedSing.Value = New ComplexUndefinied(intVisor2D.Cursor1Position.X, intVisor2D.Cursor1Position.Y)
                Else
                    SelectedSing.Value = New ComplexUndefinied(intVisor2D.Cursor1Position.X, 0)
                End If
                intVisor2D.Refresh()
            End If
        End If
    End Sub

    Protected Overrides Sub OnRenderControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If SelectedSing IsNot Nothing Then
            If TlBarBtnMoveSing.Checked AndAlso e.Button = Windows.Forms.MouseButtons.Left Then 'Move Singularity
                If SelectedSing.IsConjugated Then
                    ' On release the position is passed through Grid.ConvertX/ConvertY, which
                    ' gives the singularity its final placement; this applies only to the left
                    ' button.
                    SelectedSing.Value = New ComplexUndefinied(Grid.ConvertX(intVisor2D.Cursor1Position.X), Grid.ConvertY(intVisor2D.Cursor1Position.Y))
                Else
                    SelectedSing.Value = New ComplexUndefinied(Grid.ConvertX(intVisor2D.Cursor1Position.X), 0)
                End If
                intVisor2D.Refresh()
            End If
        End If
    End Sub

    Protected Overrides Sub OnRenderControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
#End Region

#Region "Interface Button_Click Event"
    Protected Overridable Sub ToolBarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Band.ItemClicked
        If e.ClickedItem Is TlBarBtnGetRL Then
            ' The search area is taken from the visor's current X and Y ranges each time, so
            ' zooming before clicking changes the region in which the locus is computed.
            RL.FindingArea = New Areaf(intVisor2D.XRange, intVisor2D.YRange)
            RL.CalcRootLocus()
            With CType(intVisor2D, GraphicsObjects.VisorComplexPlain)
                ' The Contains check keeps repeated calculations from adding the same locus object
                ' to the visor again.
                If Not .Contains(RL) Then .Add(RL)
            End With
        Else
            If e.ClickedItem Is TlBarBtnAddAmp Then
                ' With no selected function the handler returns at once, so the Get Root Locus
                ' state below is not recomputed.
                If LapObj Is Nothing Then Exit Sub
                RL.LaplaceDirectObject = LapObj
                TlBarBtnAddAmp.Enabled = False
                TlBarBtnAddBeta.Enabled = False
            ElseIf e.ClickedItem Is TlBarBtnAddBeta Then
                If LapObj Is Nothing Then Exit Sub
                RL.LaplaceFeedbackObject = LapObj
                TlBarBtnAddAmp.Enabled = False
                TlBarBtnAddBeta.Enabled = False
            End If

            ' Runs after either add button, so assigning the second transfer is the step that
            ' enables Get Root Locus.
            If RL.LaplaceDirectObject IsNot Nothing AndAlso RL.LaplaceFeedbackObject IsNot Nothing Then
                TlBarBtnGetRL.Enabled = True
            Else
                TlBarBtnGetRL.Enabled = False
            End If
        End If

    End Sub
#End Region

#Region "Grid Events"
    Private Sub GridUp(ByVal sender As Object, ByVal e As EventArgs)
        Grid.GridUp()
    End Sub

    Private Sub GridDown(ByVal sender As Object, ByVal e As EventArgs)
        Grid.GridDown()
    End Sub
#End Region

    Protected Sub CaptureClick(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs)

        If TlBarBtnAllowInsertion.Checked AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Add(Grid.ConvertX(intVisor2D.Cursor1Position.X), Grid.ConvertY(intVisor2D.Cursor1Position.Y))
        End If

    End Sub

    ''' <summary>
    ''' Has no body, so this bar draws nothing of its own when the visor repaints.
    ''' </summary>
    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As PaintEventArgs)

    End Sub

    Public Sub CreateNewRootLocus()
        ' Each call starts a new root locus and makes it the active one.
        RL = New Laplace.RootLocus2()
        ' Earlier loci stay in Alist, so RootLocuses lists every one created, with the active one
        ' last.
        Alist.Add(RL)
    End Sub

#Region "Add/Remove Singularity"
    ''' <summary>
    ''' Without a selected Laplace function the click is ignored. In conjugate mode the point keeps
    ''' its imaginary part and a second singularity is linked to it through Conjugate; otherwise
    ''' Imag is dropped and the point lands on the real axis.
    ''' </summary>
    Public Sub Add(ByVal Real As Single, ByVal Imag As Single)
        If LapObj Is Nothing Then
            Exit Sub
        ElseIf TlBarBtnConjugate.Checked Then
            SelectedSing = New GraphicsSingularity(Real, Imag)
            Dim Conj As New GraphicsSingularity
            Conj.Conjugate = SelectedSing
            LapObj.Add(SelectedSing)
        Else
            SelectedSing = New GraphicsSingularity(Real, 0)
            LapObj.Add(SelectedSing)
        End If
        ' The selection is cleared after each insertion, so Remove and the mouse moves need a
        ' singularity set through SelectedSingularity first.
        SelectedSing = Nothing
    End Sub

    Public Sub Add()
        ' Rnd lies in [0, 1), and CInt rounds, so the real part falls in -100..0 and the imaginary
        ' part in 0..100; for example, Rnd = 0.374 gives CInt(37.4) = 37 and a real part of -37.
        Add(-CInt(Rnd() * 100), CInt(Rnd() * 100))
    End Sub

    Public Sub Remove()
        If SelectedSing IsNot Nothing Then
            LapObj.Remove(SelectedSing)
            SelectedSing = Nothing
        Else
            ' With nothing selected, no change is made, and the user is told through an
            ' Information message.
            OnSendMessage(Me, New garviTor.MessageEventArgs("First must select a singularity", garviTor.MessageEventArgs.EMessageType.Information))
        End If

    End Sub
#End Region

End Class
