' Implements a slider editor: a TrackBar mirrored by a text box, plus accept and cancel buttons
' that record the outcome and hide the form. Value returns the number captured on accept, not the
' live TrackBar position, so a caller that sets Value reads back the old number until the user
' accepts. Hiding the form is the signal that PropertySlideUI listens for through VisibleChanged.
Imports daltaTec

Public Class SlidePropertyEditor
    Protected intIsCanceled As Boolean
    Protected intValue As Integer
    Public Event ValueChange As EventHandler(Of ValueChangedEventArgs)

    Public ReadOnly Property IsCanceled() As Boolean
        Get
            Return Me.intIsCanceled
        End Get
    End Property

    Public Property Value() As Integer
        Get
            Return intValue
        End Get
        Set(ByVal value As Integer)
            Try
                ' A value out of range makes TrackBar throw; the exception is swallowed and the
                ' position is left unchanged. intValue is not updated here.
                Me.TrackBar1.Value = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public Property Minimun() As Integer
        Get
            Return Me.TrackBar1.Minimum
        End Get
        Set(ByVal value As Integer)
            Me.TrackBar1.Minimum = value
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return Me.TrackBar1.Maximum
        End Get
        Set(ByVal value As Integer)
            Me.TrackBar1.Maximum = value
        End Set
    End Property

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAccept.Click
        Me.intValue = Me.TrackBar1.Value
        Me.intIsCanceled = False
        Me.StartClose()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.intIsCanceled = True
        Me.StartClose()
    End Sub

    Protected Sub StartClose()
        Me.Hide()
    End Sub

    Private Sub TextBoxValue_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxValue.KeyDown
        If e.KeyData = Keys.Enter Then
            ' The text is compared numerically against the bounds, then rounded by CInt. With a
            ' range of 0 to 10, "7.6" passes and sets the slider to 8, while "12" or "abc"
            ' restores the text to the current position.
            If IsNumeric(TextBoxValue.Text) AndAlso TextBoxValue.Text <= Me.TrackBar1.Maximum AndAlso TextBoxValue.Text >= Me.TrackBar1.Minimum Then
                Me.TrackBar1.Value = CInt(TextBoxValue.Text)
            Else : Me.TextBoxValue.Text = Me.TrackBar1.Value
            End If

        ElseIf e.KeyData = Keys.Escape Then
            Me.TextBoxValue.Text = Me.TrackBar1.Value
        End If
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        ' Keeps the text box in step and raises ValueChange on every position change, including
        ' changes from typed input, before any accept.
        Me.TextBoxValue.Text = Me.TrackBar1.Value
        Me.RaiseEventValueChanged(New ValueChangedEventArgs(Me.TrackBar1.Value))

    End Sub

    Private Sub SlidePropertyEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TextBoxValue.Text = Me.TrackBar1.Value
    End Sub

    Protected Sub RaiseEventValueChanged(ByVal e As ValueChangedEventArgs)
        RaiseEvent ValueChange(Me, e)
    End Sub
End Class
