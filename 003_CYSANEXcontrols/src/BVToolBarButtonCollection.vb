' Keeps a toolbar's buttons in order, linking each to the owning toolbar and, optionally, to a
' command delegate. Adding a button sets its Parent and hooks its VisibilityChange to the base
' OnChange, so visibility changes surface as the collection's Change event. Remove and Clear undo
' both and drop the delegate entry. The Execute overloads run stored delegates by button or by
' button Name.
<CLSCompliant(True)> Partial Public Class BVToolBarButtonCollection
    Inherits BVToolBarCollectionBase

    ''' <summary>
    ''' Holds the delegate given to a two-argument Add, keyed by its button; Remove and Clear delete
    ''' the entry along with the button.
    ''' </summary>
    Protected intDelHtbl As garviTor.DelegateHashTable

    Sub New(ByVal owner As BVToolBar)
        MyBase.New(owner)
        intDelHtbl = New garviTor.DelegateHashTable()
    End Sub
    Default Public Overloads ReadOnly Property Item(ByVal BtnName As String) As bvToolBarButton
        Get
            ' Linear scan that returns the first button whose Name equals BtnName, or Nothing when
            ' none matches; with duplicate names, later buttons cannot be reached here.
            Dim i As Integer
            For i = 0 To Alist.Count - 1
                If CType(Alist(i), bvToolBarButton).Name = BtnName Then
                    Return Alist(i)
                End If
            Next

            Return Nothing
        End Get
    End Property
    Default Public Overloads Property Item(ByVal index As Integer) As bvToolBarButton
        Get
            Return CType(MyBase.Item(index), bvToolBarButton)
        End Get
        Set(ByVal Value As bvToolBarButton)

            ' Storing the same instance again does nothing, so a handler is never attached twice.
            ' Otherwise the old button's handler is detached first, the base setter raises Change,
            ' and OnChange then raises it a second time.
            If Not MyBase.Item(index) Is Value Then
                If Not MyBase.Item(index) Is Nothing Then
                    RemoveHandler CType(MyBase.Item(index), bvToolBarButton).VisibilityChange, AddressOf OnChange
                End If
                MyBase.Item(index) = Value
                Value.Parent = Me.tlbar
                OnChange(Me, New System.EventArgs())
                AddHandler Value.VisibilityChange, AddressOf OnChange
            End If
        End Set
    End Property

    Public Overloads Function Add(ByVal Btn As bvToolBarButton) As Integer
        Dim n As Integer = MyBase.Add(Btn)
        Btn.Parent = Me.tlbar
        AddHandler Btn.VisibilityChange, AddressOf OnChange
        Return n
    End Function

    Public Overloads Function Add(ByVal Text As String) As Integer
        Dim btn As New bvToolBarButton()

        btn.Text = Text

        Return Me.Add(btn)
    End Function

    Public Overloads Sub Remove(ByVal Btn As bvToolBarButton)
        RemoveHandler Btn.VisibilityChange, AddressOf OnChange
        MyBase.Remove(Btn)
        Me.intDelHtbl.Remove(Btn)
    End Sub

    ''' <summary>
    ''' As Remove does for one button: handlers and delegate entries go with the buttons.
    ''' </summary>
    Public Overrides Sub Clear()
        For Each Btn As bvToolBarButton In Alist
            RemoveHandler Btn.VisibilityChange, AddressOf OnChange
            Me.intDelHtbl.Remove(Btn)
        Next
        MyBase.Clear()
    End Sub

    Public Overloads Sub AddRange(ByVal buttons As bvToolBarButton())

        ' Change is raised once for the whole range, before the loop below sets each button's
        ' Parent.
        MyBase.AddRange(buttons)

        Dim i As Integer
        Dim uBound As Integer = buttons.GetUpperBound(0)

        For i = 0 To uBound
            buttons(i).Parent = tlbar
            AddHandler buttons(i).VisibilityChange, AddressOf OnChange
        Next
    End Sub

    Public Overloads Sub Add(ByVal Btn As bvToolBarButton, ByVal Del As garviTor.BasicDelegate)
        ' The delegate entry is stored before the list add, so handlers of the resulting Change
        ' event can already find it.
        Me.intDelHtbl.Add(Btn, Del)
        Me.Add(Btn)
    End Sub

    Public Overloads Sub Add(ByVal Btn As bvToolBarButton, ByVal Del As garviTor.DefaultDelegate)
        Me.intDelHtbl.Add(Btn, Del)
        Me.Add(Btn)
    End Sub
    Public Overloads Sub Execute(ByVal Btn As BVToolBarButton, ByVal e As System.EventArgs)
        ' Passes the button, this collection as sender, and the event args on to intDelHtbl.
        Me.intDelHtbl.Execute(Btn, Me, e)
    End Sub
    Public Overloads Sub Execute(ByVal Btn As Object)

        Me.intDelHtbl.Execute(Btn)

    End Sub
    Public Overloads Sub Execute(ByVal Command As String)
        Dim Btn As BVToolBarButton

        ' Only buttons registered with a delegate are searched. The first one with a matching Name
        ' runs, and a toggle button is then shown pressed; no match does nothing.
        For Each Btn In Me.intDelHtbl.Keys
            If Btn.Name = Command Then
                Me.Execute(CObj(Btn))
                If Btn.Style = ToolBarButtonStyle.ToggleButton Then Btn.Pushed = True
                Exit Sub
            End If
        Next
    End Sub

End Class
