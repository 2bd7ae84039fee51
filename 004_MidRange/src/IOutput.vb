''' <summary>
''' Gives read access to the data a calculator holds.
''' </summary>
Public Interface IOutput
    ReadOnly Property Data() As Object
End Interface
