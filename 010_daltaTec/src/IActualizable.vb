''' <summary>
''' Contract for objects that can refresh their own state on demand.
''' </summary>
Public Interface IActualizable
    Sub Actualizar()
End Interface
