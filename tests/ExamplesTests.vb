Imports System.Reflection
Imports Xunit
Imports C = CYSANEX.Controls

' The library controls of CYSANEX.Controls that only the example hosts (Pad, scroll bars,
' toolbar and pop-up form are in CYSANEXcontrolsTests; the drawing objects in GraphicsObjectsTests).
Public Class ExamplesTests

    Private Shared Sub LeftDown(ByVal ctl As Control, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub ColorComboBoxSelectedColorSelectsItsItem()
        Using cb As New C.ColorComboBox()
            cb.SelectedColor = Color.Red
            Assert.Equal("Red", cb.SelectedItem)
            Assert.Equal(Color.Red, cb.SelectedColor)
        End Using
    End Sub

    ' The group's button sits at (2,2) with the size of its 16x16 bitmap.
    <Fact>
    Public Sub ItemGroupButtonFoldsAndUnfoldsItsItems()
        Using list As New C.CategorizedList() With {.Size = New Size(200, 120)}
            Dim g As New C.ItemGroup(list, "Group")
            g.Add(New C.ListItem(list, "First"))
            g.Add(New C.ListItem(list, "Second"))
            g.Location = New Point(0, 0)
            Dim raised As Integer = 0
            AddHandler g.OnExpand, Sub(s, e) raised += 1
            Dim open As Integer = g.Height
            LeftDown(list, 8, 8)
            Assert.Equal(open - 2 * list.DefaultRowHeight - 1, g.Height)
            LeftDown(list, 8, 8)
            Assert.Equal(open, g.Height)
            Assert.Equal(2, raised)
        End Using
    End Sub
End Class
