<CLSCompliant(True)> _
Public Class BVToolBarBandCollection
    Inherits BVToolBarCollectionBase

#Region " Public Events "

    Public Event ButtonClick(ByVal sender As System.Object, ByVal e As BVToolBarButtonClickEventArgs)
    Public Event ButtonDropDown(ByVal sender As System.Object, ByVal e As BVToolBarButtonClickEventArgs)

#End Region

    ''' <summary>
    ''' Erstellt eine leere Collection für den Toolbar
    ''' </summary>
    ''' <param name="owner">Der Toolbar</param>
    Public Sub New(ByVal owner As BVToolBar)
        MyBase.New(owner)
    End Sub

#Region " Public Properties "

    ''' <summary>
    ''' Gibt an welche Element vom Typ BVToolBarBand unter ihren Index in der Collection 
    ''' vertreten ist.
    ''' </summary>
    ''' <param name="index">Index</param>
    ''' <returns>BVToolBarBand</returns>
    Default Public Overloads Property Item(ByVal index As Integer) As BVToolBarBand
        Get
            Return CType(Me.Alist.Item(index), BVToolBarBand)
        End Get
        Set(ByVal value As BVToolBarBand)
            ' Assigning the band already stored at that index does nothing. The value must not
            ' be Nothing, because handlers are attached to it.
            If Me.Alist.Item(index) IsNot value Then
                If Me.Alist.Item(index) IsNot Nothing Then
                    ' The old band's handlers are removed first, so a replaced band no longer
                    ' forwards changes or clicks through this collection.
                    RemoveHandler CType(Me.Alist.Item(index), BVToolBarBand).Change, AddressOf OnChange
                    RemoveHandler CType(Me.Alist.Item(index), BVToolBarBand).VisibilityChange, AddressOf OnChange
                    RemoveHandler CType(Me.Alist.Item(index), BVToolBarBand).ButtonClick, AddressOf OnButtonClick
                End If
                Me.Alist.Item(index) = value
                value.Parent = Me.tlbar
                OnChange(Me, New EventArgs)
                ' Both Change and VisibilityChange route to OnChange, so any change to a band
                ' raises the collection's change.
                AddHandler value.Change, AddressOf OnChange
                AddHandler value.VisibilityChange, AddressOf OnChange
                AddHandler value.ButtonClick, AddressOf OnButtonClick
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gibt an, welches Element im Toolbar unter seinen Namen vertreten ist.
    ''' </summary>
    ''' <param name="BndName">Name des gesuchten BVToolBarBand, Gross- und Kleinschreibung wird beachtet</param>
    ''' <returns>Das BVToolBarBand-Element, das den Namen besitzt, oder Nothing, falls kein Element mit dem Namen im Toolbar vorhanden ist.</returns>
    ''' <example>
    ''' <code>
    ''' Dim myBndV As BVToolBarBand = BVToolBar1("intBndV")
    ''' 
    ''' myBndV.Name = "NeuerName"
    ''' 
    ''' Dim myBndAgain As BVToolBarBand = BVToolBar1("NeuerName")
    ''' 
    ''' If myBandV Is myBandAgain Then
    '''     MsgBox("is the Soame")  
    ''' End If
    ''' </code>
    ''' </example>
    Default Public Overloads ReadOnly Property Item(ByVal BndName As String) As BVToolBarBand
        Get
            ' Linear, case-sensitive search that returns the first band with a matching name,
            ' or Nothing if none matches.
            For i As Integer = 0 To Alist.Count - 1
                If CType(Alist.Item(i), BVToolBarBand).Name = BndName Then
                    Return CType(Alist.Item(i), BVToolBarBand)
                End If
            Next
            Return Nothing
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Fügt ein neues Element am Ende der Collection hinzu.
    ''' </summary>
    ''' <param name="band">Element das hinzugefügt werden soll.</param>
    Overloads Function Add(ByVal band As BVToolBarBand) As Integer
        MyBase.Add(band)
        ' The band gets this collection's toolbar as its parent before its events are hooked.
        band.Parent = Me.tlbar
        ' Listeners are notified before the handlers are attached, so changes the band raises
        ' during this call are not forwarded.
        OnChange(Me, New EventArgs)
        AddHandler band.Change, AddressOf OnChange
        AddHandler band.VisibilityChange, AddressOf OnChange
        AddHandler band.ButtonClick, AddressOf OnButtonClick
        Return Me.Alist.Count - 1
    End Function

    ''' <summary>
    ''' Entfernt ein Element aus der Collection
    ''' </summary>
    ''' <param name="band">Element das entfernt werden soll</param>
    Public Overloads Sub Remove(ByVal band As BVToolBarBand)
        MyBase.Remove(band)
        OnChange(Me, New EventArgs)
        ' Handlers are removed so that a removed band no longer raises collection changes or
        ' button clicks.
        RemoveHandler band.Change, AddressOf OnChange
        RemoveHandler band.VisibilityChange, AddressOf OnChange
        RemoveHandler band.ButtonClick, AddressOf OnButtonClick
    End Sub

    ''' <summary>
    ''' Fügt den Inhalt eine Reihe von BVToolBarBand an at the end of the current BVToolBarBandCollection.
    ''' </summary>
    ''' <param name="bands">Ein Array der die Elemente die hinzugefügt werden sollen</param>
    ''' <exception cref="ArgumentException">Falls einer der Elemente der Reihe ist null.</exception>
    Public Overloads Sub AddRange(ByVal bands() As BVToolBarBand)
        MyBase.AddRange(bands)
        ' Each band gets the toolbar as its parent and is hooked. Change is raised only once,
        ' after all bands have been attached.
        For i As Integer = 0 To bands.GetUpperBound(0)
            bands(i).Parent = Me.tlbar
            AddHandler bands(i).Change, AddressOf OnChange
            AddHandler bands(i).VisibilityChange, AddressOf OnChange
            AddHandler bands(i).ButtonClick, AddressOf OnButtonClick
        Next
        OnChange(Me, New EventArgs)
    End Sub

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Passes a band's button click on with the band as sender, so one handler on the
    ''' collection serves every band.
    ''' </summary>
    Protected Overloads Sub OnButtonClick(ByVal sender As Object, ByVal e As BVToolBarButtonClickEventArgs)
        RaiseEvent ButtonClick(sender, e)
    End Sub

#End Region

End Class
