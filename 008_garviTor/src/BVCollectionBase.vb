' Abstract list base that keeps its elements in a private ArrayList and exposes them through the
' non-generic ICollection and IList contracts. Derived classes add typed members on top, because
' Item and Add are Protected and reachable from outside only through an IList reference. The
' Change event is raised after an Item set, Add, AddRange, Insert, a Remove that found its value,
' and RemoveAt. Clear, CopyTo and the read members raise nothing. OnChange lets derived classes
' raise the same event themselves.
Option Explicit On
Option Strict On
Imports System.Collections

<CLSCompliant(True)> _
Public MustInherit Class BVCollectionBase
    Implements ICollection
    Implements IList

    ''' <summary>
    ''' Carries no detail of what changed, so handlers must re-read the collection; the sender is Me
    ''' except when raised through OnChange.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal e As System.EventArgs)

    ' This member holds the collection elements.
    Private Alist As New ArrayList

    Public Sub New()
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Count = Alist.Count
        End Get
    End Property

    ''' <summary>
    ''' The inner list is not a synchronized wrapper, so threads sharing an instance must lock
    ''' SyncRoot, which is the inner ArrayList's root.
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            IsSynchronized = False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            SyncRoot = Alist.SyncRoot
        End Get
    End Property

    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            IsFixedSize = False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            IsReadOnly = False
        End Get
    End Property

    ''' <summary>
    ''' The IList indexer is Protected. A set raises Change only after the assignment, so an
    ''' out-of-range index throws from ArrayList and raises no event.
    ''' </summary>
    Protected Overridable Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Alist.Item(index)
        End Get
        Set(ByVal Value As Object)
            Alist(index) = Value
            RaiseEvent Change(Me, New System.EventArgs())
        End Set
    End Property

    Public Overridable Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' A new enumerator per call, so loops over the collection can nest.
        GetEnumerator = New ArrayListEnumerator(Alist)
    End Function

    ''' <summary>
    ''' Raises a single Change for the whole batch rather than one per element.
    ''' </summary>
    Public Overridable Sub AddRange(ByVal Values() As Object)
        Alist.AddRange(Values)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Empties the list without raising Change.
    ''' </summary>
    Public Overridable Sub Clear() Implements System.Collections.IList.Clear
        Alist.Clear()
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

    Public Overridable Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        Alist.Insert(index, value)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Returns the index ArrayList assigned, which equals the previous Count; for example, adding
    ''' to a list of 3 returns 3.
    ''' </summary>
    Protected Overridable Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Add = Alist.Add(value)
        RaiseEvent Change(Me, New System.EventArgs())
    End Function

    ''' <summary>
    ''' The Contains check makes Change fire only when an element was actually removed, and only the
    ''' first equal element goes.
    ''' </summary>
    Public Overridable Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove
        If Alist.Contains(value) Then
            Alist.Remove(value)
            RaiseEvent Change(Me, New System.EventArgs())
        End If
    End Sub

    Public Overridable Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Alist.RemoveAt(index)
        RaiseEvent Change(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' VB events can be raised only inside the declaring class, so derived classes call this to
    ''' raise Change with their own sender and arguments.
    ''' </summary>
    Protected Sub OnChange(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Change(sender, e)
    End Sub

End Class
