' Launcher form that lists demo forms with icons and, when one is picked, finds a class of the
' same name in this assembly by reflection and shows a new instance. While debugging is on,
' MessageManager messages and exceptions are routed to a text box colored by message kind.
Imports garviTor
Imports CYSANEX.Controls

Public Class FrmLoader

    Private F As Form
    Private Debugg As Boolean

    Public Sub New()
        InitializeComponent()

        ' Debugg is set to True right here, so all messages are routed to the text box.
        Debugg = True
        If Debugg Then
            MessageManager.Debug = MessageManager.DebugMode.All
            AddHandler MessageManager.SendMessage, AddressOf CathMessages
            AddHandler MessageManager.SendExcepcionMessage, AddressOf CathExcepcionMessages
        Else
            MessageManager.Debug = MessageManager.DebugMode.None
        End If

        Dim ico As Icon
        ' The Icon(Type, String) constructor loads an embedded resource scoped to this type's
        ' namespace.
        ico = New Icon(Me.GetType, "AO741.ico")
        ' ItemSelected compares e.Obj.ToString with type names, so these keys must be the form
        ' class names for a launch to work.
        ImageViewer1.Add("Frm2DElectricDemo", ico.ToBitmap, "Demo of Electric Components Circuit Resolver")
        ico = New Icon(Me.GetType, "Circuit.ico")
        ImageViewer1.Add("FrmDesignerTest", ico.ToBitmap, "Demo of Circuit Designer")
        ico = New Icon(Me.GetType, "FRFalsePBack.ico")
        ImageViewer1.Add("Frm2DFRDemo", ico.ToBitmap, "Demo of Root Findeing Methods")
    End Sub

    Private Sub ImageViewer1_ItemSelected(ByVal sender As Object, ByVal e As ItmEventArgs) Handles ImageViewer1.ItemSelected
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(Me.GetType)
        Dim t As Type
        ' Matches on the short name only; the first match is tried and the loop ends whether or
        ' not it succeeds, and no match does nothing.
        For Each t In asm.GetTypes
            If t.Name = e.Obj.ToString Then
                Try
                    ' False limits creation to public parameterless constructors; any failure,
                    ' including a type that is not a Form, ends in the message box.
                    F = CType(Activator.CreateInstance(t, False), Form)
                    F.Show()
                Catch ex As Exception
                    MsgBox("An Error happens when loads " + e.Obj.ToString, MsgBoxStyle.OkOnly)
                End Try
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Info, Warning and Error each get a color and any other kind keeps the previous one; the text
    ''' is replaced, so only the latest message shows.
    ''' </summary>
    Public Sub CathMessages(ByVal sender As Object, ByVal e As MessageEventArgs)
        If e.MessageType = MessageEventArgs.EMessageType.Info Then
            txtMessages.BackColor = Color.White
        ElseIf e.MessageType = MessageEventArgs.EMessageType.Warning Then
            txtMessages.BackColor = Color.Yellow
        ElseIf e.MessageType = MessageEventArgs.EMessageType.[Error] Then
            txtMessages.BackColor = Color.Orange
        End If
        txtMessages.Text = e.MessageType.ToString + vbCrLf
        txtMessages.Text &= sender.ToString + vbCrLf
        txtMessages.Text &= e.Message
    End Sub

    ''' <summary>
    ''' Exceptions always turn the box red, regardless of message kind.
    ''' </summary>
    Public Sub CathExcepcionMessages(ByVal sender As Object, ByVal e As MessageEventArgs)
        txtMessages.BackColor = Color.Red
        txtMessages.Text = e.MessageType.ToString + vbCrLf
        txtMessages.Text &= sender.ToString + vbCrLf
        txtMessages.Text &= e.Message
    End Sub

End Class
