Option Strict On

<CLSCompliant(True)> Partial Public Class PopUpForm
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' The designer setup makes a borderless, topmost window with no control box, and keeps it out
   ''' of the taskbar.
   ''' </summary>
   Public Sub New()
       MyBase.New()

       'This call is required by the Windows Form Designer.
       InitializeComponent()
   End Sub

End Class
