''' <summary>
''' The host control of ItemGroup and ListItem rows: row height, title height and the group colour
''' they lay themselves out with.
''' </summary>
Public Class CategorizedList
    Inherits UserControl

    Public Property DefaultRowHeight As Integer = 18
    Public Property TopBorder As Integer = 20
    Public Property GroupColor As Color = Color.LightSteelBlue
End Class
