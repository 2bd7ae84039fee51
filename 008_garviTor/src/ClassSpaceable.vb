' Gives objects a place in named namespaces and tracks which objects are selected.
' NSMemberContainer holds one namespace's name, icon and member list, and NameSpaceManager
' registers these containers by name. When a Spaceable is constructed, it asks
' NameSpaceManager.Add for its namespace container and adds its parent object to it. Spaceable
' rejects names already used by a member of that container, reporting clashes through
' MessageManager instead of throwing. SpaceableDescribible adds descriptions that fall back to the
' name, and Seleccionable keeps shared counts of instances and of those currently selected.
#Region "Spaceable"
<Serializable()> Public Class NSMemberContainer
    'This class is a very usefully class to save informacion about conteiners NameSpaces and Members
    'Achive a more multiistance 
    'Descubre Namespaces
    'Tiene una dependencia unidireccional respecto de los demas, si todos los miembro de un namespace
    'desde a un punto nulo deja de existir el Namespace. su final es la clase nula.
    Implements IDisposable, IIconnable, INameable
#Region "Attributes"
    Public Event Disposing(ByVal sender As Object, ByVal e As System.EventArgs)
    Protected intNameSpace As String
    ''' <summary>
    ''' Members are held by reference. Contains(INameable) compares with List.Contains, while
    ''' Contains(String) compares each member's Name.
    ''' </summary>
    Protected ArrMembers As List(Of INameable)
    Protected intVisible As Boolean
    Protected intSystem As Boolean

    Protected ico As Drawing.Icon
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Both constructors call this. The icon is loaded from a manifest resource named
    ''' NameSpace.ico, looked up relative to the runtime type's namespace and assembly.
    ''' </summary>
    Protected Sub Initialize()
        ArrMembers = New List(Of INameable)
        ico = New Drawing.Icon(Me.GetType, "NameSpace.ico")
        intVisible = True
    End Sub
    Sub New()
        Initialize()
    End Sub
    Sub New(ByVal [NameSpace] As String)
        Initialize()
        ' Goes through the Name setter, so an empty or Nothing name throws here.
        Name = [NameSpace]
    End Sub
#End Region
#Region "Methods"
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' liberar los namespaces 
        'liberar los miembros
        RaiseEvent Disposing(Me, New System.EventArgs)
        ArrMembers.Clear()
        ArrMembers = Nothing
        intNameSpace = Nothing
        If ico IsNot Nothing Then ico.Dispose()
    End Sub
#End Region
#Region "Properites"
    Public Property Name() As String Implements INameable.Name
        Get
            Return intNameSpace
        End Get
        Set(ByVal Value As String)
            ' In VB, Nothing compares equal to "", so Nothing also takes the throwing branch.
            If Value <> "" AndAlso Value IsNot Nothing Then
                If intNameSpace <> Value Then
                    ' A name already registered with NameSpaceManager is refused with an Error
                    ' message, and the old name is kept. NameSpaceManager.Add builds the container
                    ' before registering it, so this check passes during that construction.
                    If Not NameSpaceManager.Contains(Value) Then
                        intNameSpace = Value
                    Else
                        MessageManager.Send(Me, New MessageEventArgs("NameSpace " & Value & "Already exist", MessageEventArgs.EMessageType.Error))
                    End If

                End If
            Else
                Throw New Exception("No empty string is allowed")
            End If
        End Set
    End Property
    <ComponentModel.Browsable(False)> Public ReadOnly Property Count() As Integer
        Get
            Return ArrMembers.Count
        End Get
    End Property
    <ComponentModel.Browsable(False)> Public Property Visible() As Boolean
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)
            intVisible = Value
        End Set
    End Property
    <ComponentModel.Browsable(False)> Public Property IsSystemNameSpace() As Boolean
        Get
            Return intSystem
        End Get
        Set(ByVal Value As Boolean)
            intSystem = Value
        End Set
    End Property
    <ComponentModel.Browsable(False)> Public Property Icon() As System.Drawing.Icon Implements IIconnable.Icon
        Get
            Return ico
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            ico = Value
        End Set
    End Property
    <ComponentModel.Browsable(False)> Public ReadOnly Property Members() As Object()
        'derivar a icolesccion 
        Get
            Return ArrMembers.ToArray
        End Get
    End Property
    Public Function Add(ByVal o As INameable) As Boolean
        ' Adding the same object a second time returns False and leaves Count unchanged, because
        ' duplicates are detected by reference.
        If ArrMembers.Contains(o) Then
            Return False
        Else
            ArrMembers.Add(o)
            Return True

        End If
    End Function
    Public Function Remove(ByVal o As INameable) As Boolean
        If ArrMembers.Contains(o) Then
            ArrMembers.Remove(o)
            Return True
        Else
            Return False
        End If
    End Function




    Public Function Contains(ByVal o As INameable) As Boolean
        'poitner like comparisson
        Return ArrMembers.Contains(o)
    End Function
    Public Function Contains(ByVal Name As String) As Boolean
        'name like comparisson
        For Each o As Object In ArrMembers.ToArray()

            If o.Name = Name Then
                Return True

            End If
        Next
        Return False
    End Function
#End Region

End Class
<Serializable()> Public Class Spaceable
    Implements ISpaceable
    Protected intName As String
    Protected Shared NSManager As NameSpaceManager
    Protected Shared MsManager As MessageManager
    Protected intNSMembers As NSMemberContainer
    Protected intParent As Object
    Sub New(ByVal parent As Object, ByVal [NameSpace] As String, ByVal Name As String)
        ' Order matters here. The container is fetched or created first, then Name is checked
        ' against the members already in it, and only then is the parent added, so the parent
        ' never blocks its own name. The container stores the parent object, not this Spaceable.
        Initialize()
        intNSMembers = NameSpaceManager.Add([NameSpace])
        Me.Name = Name
        intParent = parent
        intNSMembers.Add(parent)

    End Sub
    Protected Sub Initialize()
        'se Inicialza solo una vez
        If NSManager Is Nothing Then
            NSManager = New NameSpaceManager
            MsManager = New MessageManager
        Else
            'la referencia se hace cargo de eliminar la primera instancia 
            'siempre hay dependencia circular al menos una 
        End If
    End Sub
    Public ReadOnly Property MembersContainer() As NSMemberContainer
        Get
            Return intNSMembers
        End Get
    End Property
    Public ReadOnly Property Parent() As Object
        Get
            Return intParent
        End Get
    End Property

    <ComponentModel.Category("Description"), ComponentModel.DescriptionAttribute("Nombre del Objeto")> Public Property Name() As String Implements INameable.Name
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            ' Nothing and "" compare equal in VB, so both tests reject the same values and throw.
            ' A name already used in the namespace only triggers a warning and keeps the previous
            ' name, which is Nothing during construction.
            If Not (Value = Nothing) And Not (Value = "") Then
                If Not intNSMembers.Contains(Value) Then
                    intName = Value
                Else
                    MessageManager.Send(Me, New MessageEventArgs("object with same name " & Value & "exist in the nameSpace " & intNSMembers.Name, MessageEventArgs.EMessageType.Warning))
                End If
            Else
                Throw New NullReferenceException("Name can't be null")
            End If
        End Set
    End Property
    Public ReadOnly Property FullName() As String Implements ISpaceable.FullName
        'Name with the prefix NameSpace
        Get
            ' Example: a member named Point1 in namespace Geo gives "Geo.Point1".
            Return intNSMembers.Name & "." & intName
        End Get
    End Property
    Public Property [NameSpace]() As String Implements ISpaceable.[NameSpace]
        Get
            Return intNSMembers.Name
        End Get
        Set(ByVal Value As String)
            ' Moves the parent into an existing namespace. The target must already be registered
            ' and must not hold a member with this Name; otherwise a Warning is sent and nothing
            ' moves. The old container stays registered even if it is left empty.
            If Not intNSMembers.Name = Value Then
                If NameSpaceManager.Contains(Value) Then
                    Dim lNs As NSMemberContainer
                    lNs = NameSpaceManager.Item(Value)
                    If Not lNs.Contains(Name) Then
                        intNSMembers.Remove(intParent)
                        intNSMembers = lNs
                        intNSMembers.Add(intParent)
                    Else
                        MessageManager.Send(Me, New MessageEventArgs("object with same name exist in the nameSpace " & Value, MessageEventArgs.EMessageType.Warning))
                    End If
                Else
                    MessageManager.Send(Me, New MessageEventArgs("NameSpace " & Value & "doesn't exist", MessageEventArgs.EMessageType.Warning))
                End If
            End If
        End Set
    End Property


    Public Function Contains(ByVal Name As String) As Boolean
        Return intNSMembers.Contains(Name)
    End Function
End Class
<Serializable()> Public Class SpaceableDescribible
    Inherits Spaceable
    Implements IDescribible
    Protected intBriefDesc As String
    Protected intDescription As String
    Sub New(ByVal parent As Object, ByVal [NameSpace] As String, ByVal Name As String)
        MyBase.New(parent, [NameSpace], Name)

    End Sub
    <ComponentModel.Category("Description"), ComponentModel.DescriptionAttribute("Descripcion Breve")> Public Property BriefDescription() As String Implements IDescribible.BriefDescription
        Get
            ' Uses the same fallback chain as IdentificableDescribible: an empty brief description
            ' yields Name, and an empty description yields BriefDescription.
            If intBriefDesc = "" Then
                Return Name
            Else
                Return intBriefDesc
            End If
        End Get
        Set(ByVal Value As String)
            If Not Value Is Nothing Then
                intBriefDesc = Value
            Else
                intBriefDesc = ""
            End If
        End Set
    End Property
    <ComponentModel.Category("Description"), ComponentModel.DescriptionAttribute("Descripcion Detallada")> _
    Public Property Description() As String Implements IDescribible.Description
        Get
            If intDescription = "" Then
                Return BriefDescription
            Else
                Return intDescription
            End If
        End Get
        Set(ByVal Value As String)
            If Not Value Is Nothing Then
                intDescription = Value
            Else
                intDescription = ""
            End If
        End Set
    End Property

End Class
#End Region
#Region "Seleccionable"
Public Class Seleccionable
    'saber si esta seleccionado o no 

    Protected intSelected As Boolean
    Public Shared Event Selected(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Shared Event AfterDeSelection(ByVal sender As Object, ByVal e As System.EventArgs)


#Region "Atributos"
    Protected Shared intCount As Integer
    Protected Shared intSelectedCount As Integer
#End Region
#Region "Constructor"
    Sub New()
        ' Count only rises; nothing in this class lowers it when an instance goes away.
        intCount += 1
    End Sub
#End Region
#Region "Properties"
    Public Property IsSelected() As Boolean
        Get
            Return intSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Only real changes of state alter SelectedCount, so setting True twice counts once.
            ' Setting the flag does not raise Selected.
            If intSelected <> Value Then
                intSelected = Value
                If intSelected Then
                    intSelectedCount += 1
                Else
                    intSelectedCount -= 1
                End If
            End If
        End Set
    End Property
    Public Shared ReadOnly Property SelectedCount() As Integer
        Get
            Return intSelectedCount
        End Get
    End Property
    Public Shared ReadOnly Property Count() As Integer
        Get
            Return intCount
        End Get
    End Property
#End Region
#Region "Sharesd Methods"
    ''' <summary>
    ''' Each call raises Selected and then AfterDeSelection with the same arguments.
    ''' </summary>
    Public Shared Sub RaiseSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Selected(sender, e)
        RaiseEvent AfterDeSelection(sender, e)
    End Sub
#End Region
End Class
#End Region
