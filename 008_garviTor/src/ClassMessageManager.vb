''' <summary>
''' Routes status messages from any sender through one shared hub that remembers the latest message
''' per sender and raises shared events. MessageEventArgs carries the text and a severity; its enum
''' has four distinct values, and every other member is an alias for one of them.
''' MessageManager.Send stores the message under its sender and raises SendExcepcionMessage for
''' Excepcion messages and SendMessage for all others. It then returns whether the current Debug
''' level lets that severity through. Message, LastMessages and LastSenders read the stored entries,
''' so only each sender's most recent message can be read back.
''' </summary>
Public Class MessageEventArgs
    'se devuelve junto con el evento mensage
    'genera informacion de utilidad
    Inherits EventArgs
    Public MessageType As EMessageType
    Public Message As String
#Region "Clases Anidadas"

    Public Enum EMessageType
        Info
        Warning
        [Error]
        Excepcion
        Information = Info
        etInformation = Info
        etWarning = Warning
        MsgWarning = Warning
        WarningMessage = Warning
        emtWarning = Warning
        EWarning = Warning
        Inacurate = Warning
        etError = [Error]
        EError = [Error]
        msgError = [Error]
        tError = [Error]
        tCritical = [Error]
        Critical = [Error]
        Fatal = [Error]
        Alert_Error = [Error]
        ErrorMessage = [Error]
        Err = [Error]
    End Enum
#End Region
#Region "Semi Private"

    Sub New(ByVal NewMessage As String)
        ' A message built without a type defaults to Info, which passes the debug check only at
        ' DebugMode.All.
        MessageType = EMessageType.Info
        Message = NewMessage
    End Sub
    Sub New(ByVal NewMessage As String, ByVal TypeOfMessage As EMessageType)
        MessageType = TypeOfMessage
        Message = NewMessage
    End Sub
#End Region
End Class
Public Class MessageManager
    'Permite definir un metodo de captura de mensajes
#Region "Clases Anidadas"
    ''' <summary>
    ''' Ordered so that a larger value lets more severities through CheckDebug. None lets nothing
    ''' through, and All lets everything through.
    ''' </summary>
    Public Enum DebugMode
        None = 0
        All = 1
        Warnings = 2
        Errors = 3
        Exception = 4
    End Enum
#End Region
#Region "Atributos"
    Protected Shared htbl As BVHashTable
    Protected Shared intDebug As DebugMode
#End Region
#Region "Eventos"
    Public Shared Event SendMessage(ByVal sender As Object, ByVal S As MessageEventArgs)
    Public Shared Event SendExcepcionMessage(ByVal sender As Object, ByVal S As MessageEventArgs)
#End Region

#Region "Constructor"
    Shared Sub New()
        ' Creates the shared table once and starts in DebugMode.All, so every Send returns True
        ' until Debug is changed.
        If htbl Is Nothing Then
            htbl = New BVHashTable
            intDebug = DebugMode.All
        End If
    End Sub
#End Region
#Region "Properties"
    Public Shared Property Debug() As DebugMode
        Get
            Return intDebug
        End Get
        Set(ByVal Value As DebugMode)
            intDebug = Value
        End Set
    End Property

    Public Shared ReadOnly Property LastMessages() As ICollection
        Get
            Return htbl.Values
        End Get
    End Property
    Public Shared ReadOnly Property LastSenders() As ICollection
        Get
            Return htbl.Keys
        End Get
    End Property
    Public Shared ReadOnly Property Message(ByVal Sender As Object) As MessageEventArgs
        Get
            If htbl.Contains(Sender) Then
                Return htbl.Item(Sender)
            Else
                ' An unknown sender gets a new Info message with the text "No message" rather than
                ' Nothing.
                Return New MessageEventArgs("No message")
            End If
        End Get
    End Property
#End Region
#Region "Shared Methods"
    Public Shared Function Send(ByVal sender As Object, ByVal S As MessageEventArgs) As Boolean
        ' Removing before adding keeps one entry per sender, so a second Send from the same sender
        ' replaces the first.
        If htbl.Contains(sender) Then htbl.Remove(sender)
        htbl.Add(sender, S)
        'Send es estaticos y tiene overload de metodos
        If S.MessageType = MessageEventArgs.EMessageType.Excepcion Then
            RaiseEvent SendExcepcionMessage(sender, S)
        Else
            RaiseEvent SendMessage(sender, S)
        End If
        If CheckDebug(S) Then
            Return True
        Else
            ' Nothing converts to False for a Boolean result, so the function returns the outcome
            ' of CheckDebug.
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Example: with Debug set to Errors (3), a Warning passes because 3 &gt;= 2 and an Error
    ''' passes because 3 &gt;= 3. An Excepcion fails because 3 &lt; 4, and an Info message fails at
    ''' every level except All.
    ''' </summary>
    Protected Shared Function CheckDebug(ByVal S As MessageEventArgs) As Boolean
        If intDebug = DebugMode.All Then
            Return True
        ElseIf S.MessageType = MessageEventArgs.EMessageType.Warning AndAlso intDebug >= DebugMode.Warnings Then
            Return True
        ElseIf S.MessageType = MessageEventArgs.EMessageType.Error AndAlso intDebug >= DebugMode.Errors Then
            Return True
        ElseIf S.MessageType = MessageEventArgs.EMessageType.Excepcion AndAlso intDebug >= DebugMode.Exception Then
            Return True
        Else
            Return Nothing
        End If
    End Function
    'se puede invocar los metodos shared 
    Public Shared Function Send(ByVal senderName As String, ByVal S As MessageEventArgs) As Boolean
        ' In this overload the key is the name string, so messages sent by name and messages sent
        ' with the object itself are stored as separate entries.
        If htbl.Contains(senderName) Then htbl.Remove(senderName)
        htbl.Add(senderName, S)
        'Send es estaticos y tiene overload de metodos
        If S.MessageType = MessageEventArgs.EMessageType.Excepcion Then
            RaiseEvent SendExcepcionMessage(senderName, S)
        Else
            RaiseEvent SendMessage(senderName, S)
        End If
        If CheckDebug(S) Then
            Return True
        Else
            Return Nothing
        End If
    End Function

#End Region

End Class
