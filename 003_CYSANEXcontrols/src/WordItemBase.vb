' Holds a name and descriptions through a DescribibleBase, plus a dictionary of objects keyed by
' name. Add and Remove raise Changed, and the indexer reads or writes entries directly without
' raising it. ItemNames and ItemObjects return copied arrays of the keys and values.
Imports garviTor

Public Class WordItemBase
    Implements IDescribible

#Region " Members "

    ''' <summary>
    ''' Keys are unique and case-sensitive. Dictionary.Add throws on a duplicate or null key, so
    ''' every Add overload fails for a name already present.
    ''' </summary>
    Protected intHTbl As System.Collections.Generic.Dictionary(Of String, Object)
    Protected intName As garviTor.DescribibleBase
    Protected intIco As Icon

#End Region

#Region " Events "

    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Constructor "

    Public Sub New(ByVal Name As String)
        intHTbl = New System.Collections.Generic.Dictionary(Of String, Object)
        intName = New garviTor.DescribibleBase
        intName.Name = Name
    End Sub

    ''' <summary>
    ''' The description given here is stored as BriefDescription, not Description.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Description As String)
        intHTbl = New System.Collections.Generic.Dictionary(Of String, Object)
        intName = New garviTor.DescribibleBase
        intName.Name = Name
        intName.BriefDescription = Description
    End Sub

#End Region

#Region " Properties "

    Public Property Icon() As Icon
        Get
            Return intIco
        End Get
        Set(ByVal Value As Icon)
            intIco = Value
        End Set
    End Property

    Public Overridable ReadOnly Property ItemNames() As String()
        Get
            ' When the table is empty, the bounds 0 To -1 create a zero-length array. Keys and
            ' values are enumerated in the same order, so positions in ItemNames and ItemObjects
            ' correspond as long as nothing changes between the two reads.
            Dim s(0 To intHTbl.Count - 1) As String
            intHTbl.Keys.CopyTo(s, 0)
            Return s
        End Get
    End Property

    Public Overridable ReadOnly Property ItemObjects() As Object()
        Get
            Dim o(0 To intHTbl.Count - 1) As Object
            intHTbl.Values.CopyTo(o, 0)
            Return o
        End Get
    End Property

    ''' <summary>
    ''' Reading a missing name throws KeyNotFoundException. Writing adds or replaces the entry and
    ''' raises no Changed event.
    ''' </summary>
    Default Public Property Item(ByVal ItemName As String) As Object
        Get
            Return intHTbl(ItemName)
        End Get
        Set(ByVal Value As Object)
            intHTbl(ItemName) = Value
        End Set
    End Property

    Public Property Name() As String Implements IDescribible.Name
        Get
            Return intName.Name
        End Get
        Set(ByVal Value As String)
            intName.Name = Value
        End Set
    End Property

    Public Property BriefDescription() As String Implements IDescribible.BriefDescription
        Get
            Return intName.BriefDescription
        End Get
        Set(ByVal Value As String)
            intName.BriefDescription = Value
        End Set
    End Property

    Public Property Description() As String Implements IDescribible.Description
        Get
            Return intName.Description
        End Get
        Set(ByVal Value As String)
            intName.Description = Value
        End Set
    End Property

#End Region

#Region " Methodes "

    ''' <summary>
    ''' A duplicate name in the array throws partway through, leaving the earlier items added and
    ''' Changed not raised.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal Items As INameable())
        Dim Item As garviTor.INameable
        For Each Item In Items
            intHTbl.Add(Item.Name, Item)
        Next
        OnChange(New EventArgs)
    End Sub

    ''' <summary>
    ''' INameable items are keyed by Name and all other items by ToString, so two objects with the
    ''' same text collide.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal Items As ICollection)
        Dim io As Object
        For Each io In Items
            If TypeOf io Is INameable Then
                intHTbl.Add(CType(io, INameable).Name, io)
            Else
                intHTbl.Add(io.ToString, io)
            End If
        Next
        OnChange(New EventArgs)
    End Sub

    Public Overridable Overloads Sub Add(ByVal Item As INameable)
        intHTbl.Add(Item.Name, Item)
        OnChange(New EventArgs)
    End Sub

    Public Overridable Overloads Sub Add(ByVal ItemName As String, ByVal ItemObject As Object)
        intHTbl.Add(ItemName, ItemObject)
        OnChange(New EventArgs)
    End Sub

    ''' <summary>
    ''' Returns False and raises no event when the name is absent.
    ''' </summary>
    Public Overridable Function Remove(ByVal ItemName As String) As Boolean
        If intHTbl.ContainsKey(ItemName) Then
            intHTbl.Remove(ItemName)
            OnChange(New EventArgs)
            Return True
        Else
            Return False
        End If
    End Function

    Public Overridable Function Contains(ByVal ItemName As String) As Boolean
        Return intHTbl.ContainsKey(ItemName)
    End Function

    Protected Overridable Sub OnChange(ByVal e As EventArgs)
        RaiseEvent Changed(Me, e)
    End Sub

#End Region

End Class
