' Collects harmonic functions, each with an ignore flag at the same index, and combines them into
' one time-domain function. Finish joins the harmonics' names with "+" and registers the result
' through FunctionManager.Add only once; later calls return that same function even if more
' harmonics were added since. ArmonicCount holds a requested count that defaults to 21, which is
' stored but not used when the sum is built.
Imports CYSANEX.Math
Imports daltaTec
Imports garviTor

<CLSCompliant(True)> _
Public Class SpectrumContainer
    Public Const DefaultArmonicNumber As Integer = 21

    Protected intNroArmonics As Integer
    Protected intArmonics As New List(Of FunctionBase)
    Protected intIgnore As New List(Of Boolean)

    Protected intFFTFn As FunctionBase
    Protected intTFn As FunctionBase

    Sub New()
        intNroArmonics = DefaultArmonicNumber
    End Sub

#Region " M S G - Primary properties "

    Public Property SelectedFunction() As FunctionBase
        Get
            Return intFFTFn
        End Get
        Set(ByVal value As FunctionBase)
            intFFTFn = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property TimeDomainFunction() As FunctionBase
        Get
            Return intTFn
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Armonics() As FunctionBase()
        Get
            Return intArmonics.ToArray
        End Get
    End Property

    Public ReadOnly Property ArmonicsIgnoreStates() As Boolean()
        Get
            Return intIgnore.ToArray
        End Get
    End Property

    Public Property ArmonicCount() As Integer
        Get
            Return intNroArmonics
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 1 to 200 send an error or information message through MessageManager
            ' and leave the count unchanged, instead of throwing.
            If Value < 1 Then
                MessageManager.Send(Me, New MessageEventArgs("La cantidad de armonicas debe ser mayor a 1", MessageEventArgs.EMessageType.Error))
            ElseIf Value > 200 Then
                MessageManager.Send(Me, New MessageEventArgs("La cantidad de armonicas no puede superar 200", MessageEventArgs.EMessageType.Information))
            Else
                If intNroArmonics = Value Then Return
                intNroArmonics = Value
            End If
        End Set
    End Property

#End Region
    Public Sub Begin()
    End Sub
    Public Sub Add(ByVal Fn As FunctionBase)
        intArmonics.Add(Fn)
        ' Keeps intIgnore parallel to intArmonics; Finish does not read these flags.
        intIgnore.Add(False)
    End Sub
#Region "MSG- Finish"
    Public Function Finish() As FunctionBase
        Dim I As Integer
        Dim strExpresion As String

        If intTFn Is Nothing Then
            strExpresion = ""
            ' Harmonics named f1, f2 and f3 give "f1+f2+f3"; with no harmonics an empty string is
            ' passed to FunctionManager.Add.
            For I = 0 To intArmonics.Count - 1
                If I > 0 Then strExpresion &= "+"
                strExpresion &= intArmonics(I).Name
            Next

            intTFn = FunctionManager.Add(strExpresion)
        End If

        Return intTFn
    End Function
#End Region
End Class
