''' <summary>
''' Shows (key, image, description) entries as rows; a click on a row selects it and raises
''' ItemSelected with its key.
''' </summary>
Public Class ImageViewer
    Inherits UserControl

    ''' <summary>
    ''' A single member, so AllowDeletions can hold no other setting; its default is None.
    ''' </summary>
    Public Enum EAllowDeletions
        None
    End Enum

    Private Const RowHeight As Integer = 36
    Private intKeys As New List(Of String)
    Private intImages As New List(Of Image)
    Private intDescriptions As New List(Of String)
    ''' <summary>
    ''' Index of the highlighted row, or -1 while nothing has been clicked. OnPaint fills that row
    ''' and OnMouseClick updates it.
    ''' </summary>
    Private intSelected As Integer = -1
    Private intToolTip As New ToolTip

    Public Property AllowDeletions As EAllowDeletions
    Public Property EnablePreview As Boolean
    Public Property IsSelected As Boolean

    Public Event ItemSelected(ByVal sender As Object, ByVal e As ItmEventArgs)

    Public Sub Add(ByVal Key As String, ByVal Image As Image, ByVal Description As String)
        intKeys.Add(Key)
        intImages.Add(Image)
        intDescriptions.Add(Description)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Maps a pixel y to a row by integer division. For example, y = 80 gives 80 \ 36 = 2. Past the
    ''' last entry it returns -1, so clicks and hovers below the rows do nothing.
    ''' </summary>
    Private Function RowAt(ByVal y As Integer) As Integer
        Dim i As Integer = y \ RowHeight
        If i < intKeys.Count Then Return i
        Return -1
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        For i As Integer = 0 To intKeys.Count - 1
            ' Row i fills the band from i*36 to i*36+35, one pixel short of the next row.
            Dim r As New Rectangle(0, i * RowHeight, Width - 1, RowHeight - 1)
            If i = intSelected Then e.Graphics.FillRectangle(SystemBrushes.Highlight, r)
            ' The image is scaled into a 32 by 32 square inset 2 px. The key text then starts at x
            ' = 38, to its right.
            If intImages(i) IsNot Nothing Then e.Graphics.DrawImage(intImages(i), 2, r.Y + 2, RowHeight - 4, RowHeight - 4)
            e.Graphics.DrawString(intKeys(i), Font, SystemBrushes.ControlText, RowHeight + 2, r.Y + 2)
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim i As Integer = RowAt(e.Y)
        If i < 0 Then Return
        intSelected = i
        IsSelected = True
        Invalidate()
        ' The event's Obj is the row's key string, not its index or image.
        RaiseEvent ItemSelected(Me, New ItmEventArgs(intKeys(i)))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim i As Integer = RowAt(e.Y)
        ' Shows the Description of the row under the pointer, but only when EnablePreview is set.
        If EnablePreview AndAlso i >= 0 Then intToolTip.SetToolTip(Me, intDescriptions(i))
    End Sub
End Class

Public Class ItmEventArgs
    Inherits EventArgs

    Private intObj As Object

    Public Sub New(ByVal Obj As Object)
        intObj = Obj
    End Sub

    Public ReadOnly Property Obj As Object
        Get
            Return intObj
        End Get
    End Property
End Class
