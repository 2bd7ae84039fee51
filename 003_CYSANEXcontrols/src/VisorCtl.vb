Public Class VisorCtl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Initialize()
    End Sub

    Public Sub Initialize()
        ' Double-buffered user painting, fully repainted on every resize to avoid flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        Me.ResizeRedraw = True

    End Sub
End Class
