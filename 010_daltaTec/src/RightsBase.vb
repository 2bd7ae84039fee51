''' <summary>
''' Serializable holder of string keys mapped to lists of Long; Rights returns the dictionary
''' itself, so callers can change its contents.
''' </summary>
<Serializable()> _
Public Class RightsBase

    Protected Htbl As Dictionary(Of String, List(Of Long))

    Public Sub New()
        Me.Htbl = New Dictionary(Of String, List(Of Long))
    End Sub

    Public ReadOnly Property Rights() As Dictionary(Of String, List(Of Long))
        Get
            Return Me.Htbl
        End Get
    End Property
End Class
