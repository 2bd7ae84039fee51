' Provides an enumerator over an ArrayList and an abstract base for toolbar objects that keeps a
' name, enabled and visible flags, a bounds rectangle and the owning BVToolBar. The base repaints
' the owner when Enabled changes and raises VisibilityChange when Visible changes, and
' BVToolBarBandCollection wires that event to its own change notification. Setting Parent to a
' different toolbar first removes the object from the old toolbar's Bands.
#Region " Imports "

Imports System.ComponentModel

#End Region

#Region " BVToolBarBase "
''' <summary>
''' Die Klasse entspricht einem Cursor der EnumeratorInterface implementiert.
''' </summary>
''' <remarks>
''' <example>
''' <code> 
''' 
'''    v&lt;- New Enumerator()
'''       While v.MoveNext()
'''           v.Current().doSomething()
'''       End While
'''       v.Reset()
''' 
''' </code>
''' </example>
''' </remarks>
<CLSCompliant(True)> Public Class BVToolBarEnumerator
    Inherits System.Object
    Implements System.Collections.IEnumerator

    ''' <summary>
    ''' The enumerator keeps a reference to the caller's list rather than a copy, so it reads the
    ''' list's current contents on each call.
    ''' </summary>
    Private Alist As System.Collections.ArrayList
    ''' <summary>
    ''' Position -1 means "before the first element"; MoveNext must be called once before Current
    ''' returns an item.
    ''' </summary>
    Private intCurrent As Integer

    '' <summary>
    '' Enumerator Erstellen - Init's the Current Element to the position -1
    '' </summary>
    Public Sub New(ByVal AList As System.Collections.ArrayList)
        Me.Alist = AList
        Me.intCurrent = -1
    End Sub

    '' <summary>
    '' Gibt ein entsprechnden Element zurück.
    '' </summary>
    Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Before the first MoveNext or after Reset, Current returns Nothing instead of
            ' throwing.
            If Me.intCurrent >= 0 Then
                Return Me.Alist.Item(Me.intCurrent)
            Else
                Return Nothing
            End If
        End Get
    End Property

    '' <summary>
    '' Es wird überprüft ob die Enumeratorposition nicht außerhalb der Liste wird.
    '' </summary>
    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        ' Advances only while another element exists, so an empty list (Count - 1 = -1) returns
        ' False at once; at the last index it returns False and stays there. Count is read on
        ' every call, so items appended during enumeration are also visited.
        If Me.intCurrent < Me.Alist.Count - 1 Then
            Me.intCurrent += 1
            Return True
        Else
            Return False
        End If
    End Function

    '' <summary>
    '' Enumerator've Essiszustandt wiedererzeugen
    '' </summary>
    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        Me.intCurrent = -1
    End Sub

End Class

<DesignTimeVisible(False), CLSCompliant(True)> Partial Public MustInherit Class BVToolBarObjectBase
    Inherits System.ComponentModel.Component

    ''
    ' Mitglieder
    ' 
    Protected intName As String
    ''' <summary>
    ''' Enabled and Visible both start as True through Initialize, which both constructors call.
    ''' </summary>
    Protected intEnabled As Boolean
    ''' <summary>
    ''' Holds location and size together; the Location, Size and Rectangle properties all read and
    ''' write this one value.
    ''' </summary>
    Protected intRec As Rectangle

    Protected WithEvents intParent As BVToolBar
    Protected intVisible As Boolean

    Protected intBrush As System.Drawing.SolidBrush

#Region " Public Events "

    Public Event VisibilityChange(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Each concrete toolbar object paints itself with the PaintEventArgs it is handed.
    ''' </summary>
    Public Overloads MustOverride Sub Redraw(ByVal sender As Object, ByVal p As System.Windows.Forms.PaintEventArgs)

#End Region

    Public Sub New()
        Me.Initialize()
    End Sub

    Public Sub New(ByVal Name As String)
        Me.Name = Name
        Me.Initialize()
    End Sub

    Private Sub Initialize()
        intEnabled = True
        intVisible = True
    End Sub

#Region " Public Properties "

    ''
    ' Property Name
    Public Property Name() As String
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            intName = Value
        End Set
    End Property

    ''
    ' Property Enabled
    ' <summary> Aktiviert oder deaktiviert den Knopf. '
    Public Property Enabled() As Boolean
        Get
            Return Me.intEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Parsed as (intEnabled = Value) = False, so the parent toolbar is refreshed only when
            ' the value actually changes and a parent is set.
            If Me.intEnabled = Value = False Then
                Me.intEnabled = Value
                If Not Me.intParent Is Nothing Then Me.intParent.Refresh()
            End If
        End Set
    End Property

    ''
    ' Property Parent
    ' <summary> Der Besitzter der ToolBar '
    <Browsable(False)> Public Overridable Property Parent() As BVToolBar
        Get
            Return Me.intParent
        End Get
        Set(ByVal Value As BVToolBar)
            ' Moving the object to another toolbar or to Nothing removes it from the old toolbar's
            ' Bands first; assigning the same toolbar again leaves the collection untouched.
            If Not Me.intParent Is Nothing Then
                If Not Me.intParent Is Value Then
                    Me.intParent.Bands.Remove(Me)
                End If
            End If
            Me.intParent = Value
        End Set
    End Property

    ''
    ' Property Rectangle
    <Browsable(False)> Public Overridable Property Rectangle() As System.Drawing.Rectangle
        Get
            Return Me.intRec
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            Me.intRec = Value
        End Set
    End Property

    ''
    ' Property Location
    <Browsable(False)> Public Overridable Property Location() As System.Drawing.Point
        Get
            Return Me.intRec.Location
        End Get
        Set(ByVal Value As System.Drawing.Point)
            ' intRec is a field, so its Location can be changed in place; a structure returned by
            ' a property could not be changed this way.
            Me.intRec.Location = Value
        End Set
    End Property

    ''
    ' Property Size
    <Browsable(False)> Public Overridable Property Size() As System.Drawing.Size
        Get
            Return Me.intRec.Size
        End Get
        Set(ByVal Value As System.Drawing.Size)
            Me.intRec.Size = Value
        End Set
    End Property

    ''
    ' Property Visible
    Public Overridable Property Visible() As Boolean
        Get
            Return Me.intVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Same comparison pattern as Enabled: VisibilityChange is raised only on a real
            ' change, so listeners that relayout are not called needlessly.
            If Me.intVisible = Value = False Then
                Me.intVisible = Value
                RaiseEvent VisibilityChange(Me, New System.EventArgs)
            End If
        End Set
    End Property

#End Region

#Region " Protected Methods "

    ''' <summary>
    ''' Lets derived classes raise VisibilityChange with a sender other than this object.
    ''' </summary>
    Protected Overridable Sub OnVisibilityChange(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent VisibilityChange(sender, e)
    End Sub

#End Region

End Class

#End Region
