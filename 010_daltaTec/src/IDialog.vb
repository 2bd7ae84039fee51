''' <summary>
''' Contract for dialogs that report the user's accept or cancel choice.
''' </summary>
Public Interface IDialog
    Event Accept As EventHandler
    Event Cancel As EventHandler
End Interface
