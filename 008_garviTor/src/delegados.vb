' Declares an event-handler delegate signature and a parameterless procedure delegate.
Option Strict On
Public Delegate Sub DefaultDelegate(ByVal sender As Object, ByVal e As EventArgs)
Public Delegate Sub BasicDelegate()
