' Hands out integer identifiers to objects and keeps shared counts of how many exist.
' Identificable numbers objects separately for each type string, using a shared dictionary of
' counters. IdentificableBase numbers every instance from one shared sequence.
' IdentificableDescribible builds on IdentificableBase and adds a name and two descriptions:
' Description falls back to the brief description, which falls back to the name. Constructors
' raise the counts and only Dispose lowers them, so each construction needs a matching Dispose for
' the live counts to stay accurate.
#Region "Identificable"
Public Class Identificable
    Protected Shared LastId As Integer     'entrega un identificador a cada identificable
    Protected Shared IdCounter As Integer   'cuantos identificables haY? 
    Protected Shared htbl As Dictionary(Of String, Counter)
    Protected c As Counter
    Private intId As Integer
    ''' <summary>
    ''' Each construction raises the shared totals, then finds or creates the counter for Type. The
    ''' instance Id is that counter's Count after the increment, so Ids are numbered within a type
    ''' rather than across all types.
    ''' </summary>
    Sub New(ByVal Type As String)
        'Count - Numeros de Identificables por tipos
        LastId += 1
        IdCounter += 1
        ' The dictionary is created by the first construction. Count(Type), Contains and Dispose
        ' read htbl directly, so they rely on at least one Identificable having been built.
        If htbl Is Nothing Then
            htbl = New Dictionary(Of String, Counter)
        End If
        If (htbl.ContainsKey(Type)) Then
            c = htbl(Type)
            c.Increment()
        Else
            c = New Counter
            c.Increment()
            htbl.Add(Type, c)
        End If
        intId = CInt(c.Count)
    End Sub
#Region "Properties"
    <ComponentModel.Browsable(False)> Public Shared ReadOnly Property Count() As Integer
        Get
            Return IdCounter
        End Get
    End Property

    Public Shared ReadOnly Property Count(ByVal Type As String) As Integer
        Get
            If htbl.ContainsKey(Type) Then
                Return CInt(htbl(Type).Count)
            Else
                Return 0
            End If
        End Get
    End Property
    Public Shared Function Contains(ByVal Type As String) As Boolean
        If htbl.ContainsKey(Type) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Shared ReadOnly Property Last() As Integer
        Get
            Return LastId
        End Get
    End Property
    <ComponentModel.Browsable(False)> Public ReadOnly Property Id() As Integer
        Get
            Return intId
        End Get
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Lowers the live total and the counter for Type but leaves LastId unchanged. Type should be
    ''' the same string given to the constructor; an unknown Type lowers only the total.
    ''' </summary>
    Public Overridable Sub Dispose(ByVal Type As String)
        'a Dispose should come from heredera
        IdCounter -= 1
        If htbl.ContainsKey(Type) Then
            htbl(Type).Decrement()

        End If
    End Sub
#End Region
End Class
#End Region

#Region "Identificables"
Public Class IdentificableBase
    Implements IIdentificable, IDisposable
    Protected Shared LastId As Integer   'entrega un identificador a cada identificable
    Protected Shared IdCounter As Integer   'cuantos identificables haY? 
    Protected intId As Integer
    Sub New()
        ' Id is read before LastId is incremented, so the first instance gets 0. Three
        ' constructions give Ids 0, 1 and 2 and leave Last at 3. LastId never decreases, so
        ' Dispose does not make an Id available again.
        intId = LastId
        LastId += 1
        IdCounter += 1
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Although this is an instance property, it returns the shared live count, so every instance
    ''' reports the same value.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.Category("Identification")> Public ReadOnly Property Count() As Integer Implements IIdentificable.Count
        Get
            Return IdCounter
        End Get
    End Property

    <ComponentModel.Browsable(False), ComponentModel.Category("Identification")> Public ReadOnly Property Last() As Integer
        Get
            Return LastId
        End Get
    End Property
    <ComponentModel.Browsable(False), ComponentModel.Category("Identification")> Public ReadOnly Property Id() As Integer Implements IIdentificable.Id
        Get
            Return intId
        End Get
    End Property
#End Region
#Region "Methods"
    Overridable Sub Dispose() Implements IDisposable.Dispose
        'a Dispose should come from heredera
        IdCounter -= 1
    End Sub
#End Region
End Class

Public Class IdentificableDescribible
    Inherits IdentificableBase
    Implements IDescribible
    Protected intBriefDesc As String
    Protected intDescription As String
    Protected intName As String

    Sub New()
        MyBase.New()
        intBriefDesc = ""
        intDescription = ""
        ' The default name joins "Some" with the Id; for example, the instance with Id 4 is named
        ' "Some4".
        intName = "Some" & intId
    End Sub
    Sub New(ByVal Name As String, ByVal Description As String, ByVal BriefDescription As String, ByVal AutoIndex As Boolean)
        MyBase.New()
        ' The Id is appended to the given name, so "Node" on the instance with Id 7 becomes
        ' "Node7".
        Me.Name = Name & intId
        Me.Description = Description
        Me.BriefDescription = BriefDescription
    End Sub

    Sub New(ByVal Name As String, ByVal Description As String, ByVal BriefDescription As String)
        ' With no explicit MyBase.New, VB still runs the parameterless base constructor, so this
        ' instance also receives an Id.
        Me.Name = Name
        Me.Description = Description
        Me.BriefDescription = BriefDescription
    End Sub
    <ComponentModel.Category("Description"), ComponentModel.Browsable(False)> Public Property BriefDescription() As String Implements IDescribible.BriefDescription
        Get
            ' An empty brief description falls back to Name. Setters store "" for Nothing, so this
            ' test also covers values that were never set.
            If intBriefDesc <> "" Then
                Return intBriefDesc
            Else
                Return Name
            End If
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                intBriefDesc = ""
            Else
                intBriefDesc = Value

            End If
        End Set
    End Property
    <ComponentModel.Browsable(False), ComponentModel.Category("Description")> Public Property Description() As String Implements IDescribible.Description
        Get
            ' Falls back to BriefDescription, which can in turn fall back to Name, so with nothing
            ' set Description returns the name.
            If intDescription <> "" Then
                Return intDescription
            Else
                Return BriefDescription
            End If
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                intDescription = ""
            Else
                intDescription = Value

            End If
        End Set
    End Property

    <ComponentModel.Category("Description")> Public Property Name() As String Implements IDescribible.Name
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                intName = ""
            Else
                intName = Value

            End If
        End Set
    End Property

End Class
#End Region
