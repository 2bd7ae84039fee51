' Hides the button's Location, Rectangle and Size from the designer's property grid.
Imports System.Windows.Forms.Design

Public Class BVToolBarButtonDesigner
	Inherits ControlDesigner
	Protected Overrides Sub PostFilterProperties(ByVal Properties As IDictionary)
		Properties.Remove("Location")
		Properties.Remove("Rectangle")
		Properties.Remove("Size")
	End Sub

End Class
