''' <summary>
''' Borderless, maximized window that stretches a given image over its whole client area. It closes
''' on Escape or, with HideEnable set, hides on a user close so the caller can show the same
''' instance again through ShowFullScreen.
''' </summary>
Public Class FrmFullScreen

    Private bmp As Bitmap
    Private intHideEnable As Boolean

    Sub New()
        MyBase.new()
        InitializeComponent()
    End Sub

    Sub New(ByVal Img As System.Drawing.Image)
        MyBase.new()
        InitializeComponent()
        ' CType throws if the image is not a Bitmap.
        bmp = CType(Img, Bitmap)
        Me.WindowState = FormWindowState.Maximized
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
    End Sub

    Public Property HideEnable() As Boolean
        Get
            Return intHideEnable
        End Get
        Set(ByVal Value As Boolean)
            intHideEnable = Value
        End Set
    End Property


    Private Sub OnRefresh(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        If Not bmp Is Nothing Then
            ' Stretches to the form's size, so the aspect ratio is not kept.
            e.Graphics.DrawImage(bmp, 0, 0, Me.Width, Me.Height)
        End If
    End Sub


    Private Sub FrmFullScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim VarComp As Integer
        ' Escape calls Close, so it also lands here with CloseReason UserClosing.
        If Me.intHideEnable = True AndAlso e.CloseReason = CloseReason.UserClosing Then
            VarComp = 1
        Else
            VarComp = 0
        End If
        Select Case VarComp
            Case 1
                e.Cancel = True
                Me.Hide()
            Case Else
        End Select
    End Sub

    Private Sub On_KeyPress(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Public Sub ShowFullScreen(ByVal size As Size)
        Me.Size = size
        Me.Show()
    End Sub

    Public Sub ShowFullScreen()
        ' WorkingArea excludes the taskbar.
        Me.Size = Screen.PrimaryScreen.WorkingArea.Size
        Me.Show()
    End Sub
End Class
