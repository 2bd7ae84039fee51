''' <summary>
''' Base for helpers; all instances share one log file kept next to this assembly.
''' </summary>
Public Class UtilityBase

    Protected Shared LogUtil As LogUtility
    Shared Sub New()


        If LogUtil Is Nothing Then
            Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim lc As String = ass.CodeBase.Substring("file:///".Length)
            lc = IO.Path.GetDirectoryName(lc)
            LogUtil = New LogUtility(System.IO.Path.Combine(lc, "UtilitiesLog.txt"))
        End If

    End Sub


    ''' <summary>
    ''' Instance overloads pass this object, or its ToString text, as the sender.
    ''' </summary>
    Public Overridable Sub Log(ByVal Message As String, ByVal ex As Exception)
        LogUtil.Log(Me.ToString(), Message, ex)
    End Sub

    Protected Overridable Sub Log(ByVal Messages() As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Me, Messages, Level)
    End Sub
    Protected Overridable Sub Log(ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Me, Message, Level)
    End Sub
    Public Shared Sub Log(ByVal Sender As Object, ByVal Message As String, ByVal ex As Exception)
        LogUtil.Log(Sender.ToString(), Message, ex)
    End Sub
    Public Shared Sub Log(ByVal Sender As Object, ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Sender.ToString(), Message, Level)
    End Sub
    Public Shared Sub Log(ByVal Sender As String, ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Sender, Message, Level)
    End Sub
End Class
