' Event data carrying the pad direction that was clicked.
Option Explicit On 

Imports System

Public Class PadEventArgs : Inherits EventArgs
  Public Direction As PadDirection

  Public Sub New(ByVal dir As PadDirection)
    Direction = dir
  End Sub
End Class
