''' <summary>
''' Keeps one shared registry of NSMemberContainer objects, keyed by namespace name. Add returns the
''' existing container for a name, or creates and registers a new one; it throws for null or empty
''' names. Item and GetNameSpace look containers up and return Nothing for unknown names, and the
''' Item setter only replaces names already present. Remove unregisters a namespace only when its
''' container is empty, disposing the container first. Otherwise Remove reports an Error through
''' MessageManager and returns False.
''' </summary>
Public Class NameSpaceManager
    'esta clase permite administrar los containes namespaces

    'one instance
    '1 hastable

    'shared propierties
    '-ContainerNamespaces
    '-Namespaces
    '-Containers
    '-Item

    'shared methods
    'add
    'remove
    'Contains
    'get Container Namespace (by name)


#Region "Atributes"
    Protected Shared Htbl As Dictionary(Of String, NSMemberContainer)
#End Region
#Region "Constructor"
    Shared Sub New()

        If Htbl Is Nothing Then
            Htbl = New Dictionary(Of String, NSMemberContainer)
        End If

    End Sub
#End Region
#Region "Shared Methods"
    'shared propierties
    '-ContainerNamespaces
    '-Namespaces
    '-Containers
    '-Item
    Public Shared ReadOnly Property NameSpacesContainers() As ICollection
        Get
            Return Htbl.Values
        End Get
    End Property
    Public Shared ReadOnly Property NameSpaces() As ICollection
        Get
            Return Htbl.Keys
        End Get
    End Property


    Public Shared Property Item(ByVal [NameSpace] As String) As NSMemberContainer
        Get
            ' An unknown name yields Nothing here, whereas the dictionary indexer would throw.
            If Htbl.ContainsKey([NameSpace]) = False Then Return Nothing
            Return Htbl.Item([NameSpace])
        End Get
        Set(ByVal Value As NSMemberContainer)
            ' Unknown names are ignored, so this setter never registers a new namespace; Add is
            ' the only way to do that.
            If Htbl.ContainsKey([NameSpace]) Then
                Htbl.Item([NameSpace]) = Value
            End If
        End Set
    End Property
    Public Shared Function Remove(ByVal [NameSpace] As String) As Boolean
        'remove
        Dim ret As Boolean = False
        If Htbl.ContainsKey([NameSpace]) Then
            ' Dispose runs before removal, so the container's Disposing event fires while the
            ' namespace is still registered.
            If Htbl.Item([NameSpace]).Count = 0 Then
                Htbl.Item([NameSpace]).Dispose()
                Htbl.Remove([NameSpace])
                ret = True
            Else
                ' message error 
                MessageManager.Send(GetType(NameSpaceManager), New MessageEventArgs("NameSpace " & [NameSpace] & " not empty can't be removed", MessageEventArgs.EMessageType.Error))
            End If
        Else
            MessageManager.Send(GetType(NameSpaceManager), New MessageEventArgs("NameSpace " & [NameSpace] & " dosn't exist", MessageEventArgs.EMessageType.Error))
            ' message error 
        End If
        Return ret
    End Function
    Public Shared Function Add(ByVal NewNameSpace As String) As NSMemberContainer
        'add
        'siempre agrega
        'Si no existe lo crea y entrega uno del output.
        If NewNameSpace Is Nothing OrElse NewNameSpace = "" Then
            Throw New InvalidExpressionException("NameSpace can't be null or empty")
        End If

        If Htbl.ContainsKey(NewNameSpace) Then
            Return Htbl.Item(NewNameSpace)
        End If

        Dim ns As NSMemberContainer
        ' The container is built before it is added to the dictionary, so its Name setter's
        ' duplicate check passes for this name.
        ns = New NSMemberContainer(NewNameSpace)
        Htbl.Add(NewNameSpace, ns)
        Return ns

    End Function
    Public Shared Function Contains(ByVal [NameSpace] As String) As Boolean
        'like name
        Return Htbl.ContainsKey([NameSpace])
    End Function
    Public Shared Function GetNameSpace(ByVal Name As String) As NSMemberContainer
        'get Container Namespace (by name)
        If Htbl.ContainsKey(Name) Then
            Return Htbl.Item(Name)
        End If
        Return Nothing
    End Function
#End Region

End Class
