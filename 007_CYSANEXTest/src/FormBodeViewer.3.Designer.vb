Partial Class FormBodeViewer
    Inherits System.Windows.Forms.Form

End Class
