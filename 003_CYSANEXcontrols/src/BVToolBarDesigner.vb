' Hides the toolbar's background image, anchoring, location, size, dock padding and auto-scroll
' settings from the designer's property grid.
Imports System.Windows.Forms.Design

Public Class BVToolBarDesigner
	Inherits ControlDesigner
	Protected Overrides Sub PostFilterProperties(ByVal Properties As IDictionary)
		Properties.Remove("BackgroundImage")
		Properties.Remove("Anchor")
		Properties.Remove("Location")
		Properties.Remove("Size")
		Properties.Remove("DockPadding")
		Properties.Remove("AutoScrollMinSize")
		Properties.Remove("AutoScroll")
		Properties.Remove("AutoScrollMargin")
	End Sub

End Class
