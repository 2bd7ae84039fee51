Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form

#Region " Toolstrip for math functions"
#End Region

End Class
