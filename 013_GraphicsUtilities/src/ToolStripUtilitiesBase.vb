' Base classes for tool strips tied to a ToolStripContainer. ToolStripUtilitiesBase is a
' visor-bound tool with an image list, a blue pen and a Band strip whose item clicks it re-raises
' as ItemClicked. The derived class must create Band, since Visible, ShowToolBar and HideToolBar
' all act on it. ToolStripBase is itself a ToolStrip, yet it likewise shows and hides a separate
' Band, and it fixes its image list at 32 by 32 pixels.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing
Imports garviTor
Imports GraphicsObjects

Public MustInherit Class ToolStripUtilitiesBase
    Inherits GraphicsToolWVisor


    Protected intPen As Pen
    Protected TlBar As ToolStripContainer
    Protected WithEvents Band As ToolStrip
    Protected ImgLst As ImageList


    Public Event ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)

    ''' <summary>
    ''' Band is not created here; until a derived constructor assigns it, the visibility members
    ''' throw NullReferenceException.
    ''' </summary>
    Sub New(ByVal Visor2D As IVisorBase, ByVal TlBar As ToolStripContainer)
        MyBase.New(Visor2D)
        Me.TlBar = TlBar
        intPen = New Pen(Color.Blue)
        ImgLst = New ImageList
    End Sub


    <Browsable(False)> Public ReadOnly Property Container() As System.Windows.Forms.ToolStripContainer
        Get
            Return TlBar
        End Get
    End Property


    <Browsable(False)> _
    Public Property Visible() As Boolean
        Get
            Return Band.Visible
        End Get
        Set(ByVal Value As Boolean)
            Band.Visible = Value
        End Set
    End Property

    Public Sub ShowToolBar()
        Band.Visible = True
    End Sub

    Public Sub HideToolBar()
        Band.Visible = False
    End Sub

    ''' <summary>
    ''' Bound through Handles as soon as a derived class assigns the WithEvents Band; forwards every
    ''' item click unchanged to ItemClicked subscribers.
    ''' </summary>
    Protected Overridable Sub OnButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Band.ItemClicked
        RaiseEvent ItemClicked(sender, e)
    End Sub
End Class


Public MustInherit Class ToolStripBase
    Inherits System.Windows.Forms.ToolStrip

    Protected TlBarContainer As ToolStripContainer


    Protected WithEvents Band As ToolStrip
    Protected ImgLst As ImageList


    Sub New(ByVal MainToolBar As ToolStripContainer)
        MyBase.New()
        TlBarContainer = MainToolBar
        ImgLst = New ImageList()
        ' Images added to ImgLst are resized to 32 by 32.
        ImgLst.ImageSize = New Size(32, 32)
    End Sub


    '-------------------------------------------------------------------------------
    '	ToolBarIsVisible
    '
    ' Summary:	return ToolBar's Visibility status
    '-------------------------------------------------------------------------------
    <Browsable(False)> Public Property ToolBarIsVisible() As Boolean
        Get
            ' Reports Band's visibility, not the Visible state of this strip itself.
            Return Band.Visible
        End Get
        Set(ByVal Value As Boolean)
            Band.Visible = Value
        End Set
    End Property

    Public Sub ShowToolBar()
        Band.Visible = True
    End Sub

    Public Sub HideToolBar()
        Band.Visible = False
    End Sub
End Class
