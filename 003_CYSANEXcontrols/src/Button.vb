' Draws a small window-style glyph button by asking ControlPaint to paint a caption or scroll-bar
' button. The glyph depends on the chosen style and the current pressed state. Every constructor
' ends in Initialize, which creates the background brush and attaches Redraw to Paint. If an Icon
' image is set, Redraw paints that image instead of the glyph. The property setters and the mouse
' handlers change the shared fields and then call Refresh, so the new look is painted at once.
' On_Disposed releases the brush and any bitmap this button loaded itself.
Option Strict On

Imports System.Windows.Forms.ControlPaint
Imports System.Drawing.Graphics
Imports System.Windows.Forms

Partial Public Class Button : Inherits System.Windows.Forms.UserControl

  ' Constructor Procedures
  Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

      ' --- Initialization procedure
      Call Initialize()
  End Sub

  ''' <summary>
  ''' The style is stored before Initialize runs, so the first paint already uses it. Without this
  ''' constructor, intStyle keeps its default of Minimize (0).
  ''' </summary>
  Public Sub New(ByVal Style As BtnStyle)
      MyBase.New()

      ' --- Computes intStyle
      intStyle = Style

      ' --- Initializes button
      Call Initialize()

  End Sub

  Public Sub New(ByVal ImageName As String)
      MyBase.New()

      ' Dir returns the file name only when a file with that name exists in the current directory.
      ' When it does not, the text differs and the button falls back to the Close glyph.
      If Dir(System.Environment.CurrentDirectory & "\" & ImageName, FileAttribute.Archive) = ImageName Then
          ' --- The file exists

          ' --- Computes intImage
          intLoadedIcon = New System.Drawing.Bitmap(ImageName)
          ' The bitmap is also kept in intLoadedIcon because only that field is disposed with the
          ' control.
          intIcon = intLoadedIcon

          ' --- Adapt the size of the control to the size of the image
          Me.Size = intIcon.Size
      Else
          ' --- The image doesn't exist

          ' --- Computes intStyle
          intStyle = BtnStyle.Close
      End If

      ' --- Initializes buttons
      Call Initialize()

  End Sub

  ''' <summary>
  ''' The brush takes BackColor as it is at this moment. Later BackColor changes do not reach it.
  ''' </summary>
  Protected Sub Initialize()

      ' --- Initializes main members
      intbrush = New Drawing.SolidBrush(Me.BackColor)
      intBtnState = ButtonState.Normal

      AddHandler Paint, AddressOf Me.Redraw
  End Sub

#Region "Members"

  ' --- Next  image
  Protected intIcon As Drawing.Image

  ' --- Retourne la nouvelle valeur de l'image
  Public Property Icon() As Drawing.Image
      Get
          Icon = intIcon
      End Get
      Set(ByVal Value As Drawing.Image)
          ' Refresh repaints right away, so a new image shows without waiting for another
          ' invalidation.
          intIcon = Value
          Me.Refresh()
      End Set
  End Property


  ' --- Retourne ou change l'image courantte
  Protected intStyle As BtnStyle

  Public Property Style() As BtnStyle
      Get
          Style = intStyle
      End Get
      Set(ByVal Value As BtnStyle)
          intStyle = Value
          Me.Refresh()
      End Set
  End Property

  ' --- Retourne ou change l'état de l'image courantte
  Protected intBtnState As ButtonState

  Public Property BtnState() As ButtonState
      Get
          BtnState = intBtnState
      End Get
      Set(ByVal Value As ButtonState)
          intBtnState = Value
          Me.Refresh()
      End Set
  End Property

  ' --- Pour attribuer un tooltip
  Protected intToolTipTex As String

  Public Property ToolTipTex() As String
      Get
          ToolTipTex = intToolTipTex
      End Get
      Set(ByVal Value As String)
          ' No Refresh here, because the tooltip text plays no part in painting.
          intToolTipTex = Value
      End Set
  End Property

#End Region

  ' --- style and type
  Public Enum BtnStyle
      Minimize
      Maximize
      Close
      Help
      Restore
      TriangleDown = 10
      TriangleUp
      TriangleLeft
      TriangleRight
      Max = 14
      Min = 15
  End Enum

  ''' <summary>
  ''' Converts a BtnStyle into the integer value of a ControlPaint CaptionButton or ScrollButton.
  ''' For example, TriangleUp becomes ScrollButton.Up and Help becomes CaptionButton.Help. Styles
  ''' with no branch leave OutStyle unchanged.
  ''' </summary>
  Protected Sub RetrieveEquivalence(ByVal InStyle As BtnStyle, ByRef OutStyle As Integer)
      ' -- Vers Boutons standards
      If InStyle = BtnStyle.TriangleDown Then
          OutStyle = CaptionButton.Minimize
      ElseIf InStyle = BtnStyle.TriangleUp Then
          OutStyle = ScrollButton.Up
      ElseIf InStyle = BtnStyle.TriangleLeft Then
          OutStyle = CaptionButton.Maximize
      ElseIf InStyle = BtnStyle.TriangleRight Then
          OutStyle = CaptionButton.Restore
      ElseIf InStyle = BtnStyle.Min Then
          OutStyle = ScrollButton.Min
      ElseIf InStyle = BtnStyle.Max Then
          OutStyle = ScrollButton.Max
      ElseIf InStyle = BtnStyle.Maximize Then
          OutStyle = CaptionButton.Maximize
      ElseIf InStyle = BtnStyle.Minimize Then
          OutStyle = CaptionButton.Minimize
      ElseIf InStyle = BtnStyle.Close Then
          OutStyle = CaptionButton.Close
      ElseIf InStyle = BtnStyle.Restore Then
          OutStyle = CaptionButton.Restore
      ElseIf InStyle = BtnStyle.Help Then
          OutStyle = CaptionButton.Help
      End If
  End Sub

  Protected Sub Draw(ByVal g As Graphics, ByVal Location As Point, ByVal Style As BtnStyle, ByVal BtnState As ButtonState)
      Dim s As Integer

      Call RetrieveEquivalence(Style, s)
      ' The numeric enum value picks the painter. Values 0 to 4 go to DrawCaptionButton. Values
      ' from 10 up to 19 go to DrawScrollButton, so TriangleUp (11) is drawn as ScrollButton.Up
      ' filling the whole control. Values of 20 or more draw nothing.
      If Style < 10 Then
          ' --- CaptionButton
          ControlPaint.DrawCaptionButton(g, Location.X, Location.Y, Width, Height, CType(s, CaptionButton), BtnState)
      ElseIf Style < 20 Then
          ' --- ScrollBarButton
          ControlPaint.DrawScrollButton(g, Location.X, Location.Y, Width, Height, CType(s, ScrollButton), BtnState)

      Else
          ' --- CustomButton
      End If
  End Sub

#Region "Graphic Handlers"

  Protected Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
      Dim s As Integer

      ' In this control's own Paint, drawing starts at the origin. Otherwise drawing is shifted by
      ' this control's Location. In both cases a set Icon takes the place of the background and
      ' glyph.
      If sender IsNot Me Then
          If intIcon IsNot Nothing Then
              p.Graphics.DrawImage(intIcon, Me.Location.X, Me.Location.Y)
          Else
              p.Graphics.FillRectangle(intbrush, Me.Location.X, Me.Location.Y, Width, Height)

              ' --- Computes s
              RetrieveEquivalence(intStyle, s)

              Call Draw(p.Graphics, Me.Location, intStyle, intBtnState)
          End If
      Else
          If intIcon IsNot Nothing Then
              p.Graphics.DrawImage(intIcon, 0, 0)
          Else
              Dim l As New Point(0, 0)
              p.Graphics.FillRectangle(intbrush, 0, 0, Width, Height)
              Call Draw(p.Graphics, l, intStyle, intBtnState)
          End If
      End If
  End Sub

  Protected intbrush As System.Drawing.SolidBrush

  ' --- Bitmap loaded by the ImageName constructor, owned by this button
  Private intLoadedIcon As Drawing.Bitmap

  ''' <summary>
  ''' Only the bitmap this button loaded itself is disposed. An image given through Icon stays with
  ''' whoever supplied it.
  ''' </summary>
  Private Sub On_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
      If intbrush IsNot Nothing Then intbrush.Dispose()
      If intLoadedIcon IsNot Nothing Then intLoadedIcon.Dispose()
  End Sub

#End Region

#Region "Mouse Handlers"
  Protected Sub On_MouseDown(ByVal sender As Object, ByVal m As MouseEventArgs) Handles Me.MouseDown
      intBtnState = ButtonState.Pushed
      Me.Refresh()
  End Sub

  Protected Sub On_MouseUp(ByVal sender As Object, ByVal m As MouseEventArgs) Handles Me.MouseUp
      ' Release sets Flat, not Normal, so once the button has been clicked it does not return to
      ' its initial Normal look.
      intBtnState = ButtonState.Flat
      Me.Refresh()
  End Sub
#End Region

End Class
