' Represents one named row of a CategorizedList that paints its name inside a bordered rectangle,
' taking its height from the rectangle built in Initialize. The owning ItemGroup sets ParentGroup
' when it adds the row.
Imports GraphicsObjects
Imports garviTor

<CLSCompliant(True)> Partial Public Class ListItem
    Inherits CommonItemBase
    Implements IComparable

    Protected intName As String
    Protected intParentGroup As ItemGroup

    Public Sub New(ByVal ParentControl As CategorizedList, ByVal Description As String)
        MyBase.New(ParentControl)
        Me.Initialize(ParentControl, Description)
    End Sub

    Protected Overridable Sub Initialize(ByVal ParentControl As CategorizedList, ByVal MemberName As String)
        intName = MemberName
        ' Starts one row height from the left, clear of the group's coloured strip, and spans the
        ' rest of the parent width; e.g. width 200 and row height 18 give (18, 0, 182, 18).
        b = New Rectangle(ParentControl.DefaultRowHeight, 0, ParentControl.Width - ParentControl.DefaultRowHeight, ParentControl.DefaultRowHeight)
    End Sub

    Public Property ParentGroup() As ItemGroup
        Get
            Return Me.intParentGroup
        End Get
        Set(ByVal Value As ItemGroup)
            Me.intParentGroup = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return Me.b.Height
        End Get
    End Property

    Protected Sub DrawText(ByVal text As String, ByVal p As PaintEventArgs)
        Dim SizFont As SizeF
        Dim intRectangle As Rectangle = Me.b
        SizFont = p.Graphics.MeasureString(text, Me.intFont)

        ' Vertically centred: e.g. height 18 and text height 14 draw the text at Y + 2.
        p.Graphics.DrawString(text, Me.intFont, intBrushText, Me.b.Left + 1, Me.b.Y + 0.5 * Me.b.Height - 0.5 * SizFont.Height)
        p.Graphics.DrawRectangle(Me.intPen, intRectangle)

    End Sub

    Public Overrides Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)
        Me.DrawText(Me.intName, p)
    End Sub

    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is ListItem Then
            ' Ascending by name; arguments that are not a ListItem give -1.
            If CType(obj, ListItem).intName < Me.intName Then
                Return 1
            ElseIf CType(obj, ListItem).intName = Me.intName Then
                Return 0
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function

End Class 'ListItem
