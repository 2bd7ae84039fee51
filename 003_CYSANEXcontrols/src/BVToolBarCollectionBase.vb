' Wraps an ArrayList as a non-generic IList of toolbar items and raises Change after each mutation
' made through it: indexed set, Add, AddRange, Insert, Remove, RemoveAt and Clear. Reads such as
' Count, Contains, IndexOf and CopyTo pass straight to the list without an event. Derived classes
' forward their items' own events through OnChange, so subscribers listen to one Change event.
' tlbar holds the owning toolbar, which the derived button collection assigns to each button as
' its Parent.
Imports System.Collections


<CLSCompliant(True)> Partial Public Class BVToolBarCollectionBase
    Implements ICollection, IEnumerable, IList

    Protected tlbar As BVToolBar
    Protected Alist As System.Collections.ArrayList

    Public Event Change(ByVal sender As Object, ByVal e As System.EventArgs)
    Sub New(ByVal owner As BVToolBar)
        MyBase.New()
        tlbar = owner
        Me.Alist = New System.Collections.ArrayList()
    End Sub
    Public Property Parent() As BVToolBar
        Get
            Return tlbar
        End Get
        Set(ByVal Value As BVToolBar)
            tlbar = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return Me.Alist.Count
        End Get
    End Property

    ''' <summary>
    ''' No built-in locking; SyncRoot returns the inner ArrayList's root, so locking either object
    ''' coordinates on the same thing.
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Alist.SyncRoot
        End Get
    End Property

    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Protected in the class but reachable through IList.Item; the setter raises Change even when
    ''' the stored value is the one already there.
    ''' </summary>
    Default Protected Overridable Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Alist.Item(index)
        End Get
        Set(ByVal Value As Object)
            Alist.Item(index) = Value
            RaiseEvent Change(Me, New System.EventArgs())
        End Set
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator _
      Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumeration walks the live inner list rather than a snapshot.
        Return New BVToolBarEnumerator(Alist)
    End Function

    Public Overridable Overloads Sub AddRange(ByVal Values() As Object)
        ' A Nothing array makes ArrayList.AddRange throw before any Change is raised; an empty
        ' array still raises Change once.
        Alist.AddRange(Values)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    Public Overridable Sub Clear() Implements System.Collections.IList.Clear
        Me.Alist.Clear()
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    Public Overridable Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        Alist.CopyTo(array, index)
    End Sub
    Public Overridable Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return Alist.Contains(value)
    End Function
    Public Overridable Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return Alist.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        Alist.Insert(index, value)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Protected but exposed through IList.Add. Returns the new element's index, for example 2 when
    ''' two items were already present.
    ''' </summary>
    Protected Overridable Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Dim n As Integer
        n = Alist.Add(value)
        RaiseEvent Change(Me, New System.EventArgs())
        Return n
    End Function

    Public Overridable Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        ' Checking Contains first makes removing an absent value silent, with no Change raised.
        If Alist.Contains(value) Then
            Alist.Remove(value)
            RaiseEvent Change(Me, New System.EventArgs())
        End If
    End Sub

    Public Overridable Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Alist.RemoveAt(index)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    Protected Sub OnChange(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Keeps the sender of the forwarded event instead of substituting this collection, so
        ' subscribers can tell item events from collection mutations.
        RaiseEvent Change(sender, e)

    End Sub
End Class
