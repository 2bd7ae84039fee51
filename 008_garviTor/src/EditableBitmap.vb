''' <summary>
''' Wraps a bitmap to be edited by its owner; the bitmap's bits are not locked, so the owner can keep drawing on it.
''' </summary>
Public Class EditableBitmap
    Private intBitmap As System.Drawing.Bitmap

    Sub New(ByVal Bmp As System.Drawing.Bitmap)
        intBitmap = Bmp
    End Sub
End Class
