' Provides a property-grid drop-down editor that shares one FormEditor among all instances.
' GetEditControl loads the current value into the editor as text (an empty string for Nothing),
' and GetEditedValue returns the editor's Value unless the user canceled. Each entry point creates
' the control if it is still Nothing, so the order in which they are first called does not matter.
Imports CYSANEX.controls

Public Class FormPropertyEditorUI
    Inherits PropertyEditorBase
    ''' <summary>
    ''' Shared field, so every FormPropertyEditorUI and the Editor property hand out the same
    ''' control instance.
    ''' </summary>
    Shared myControl As FormEditor
    Shared Sub New()
        If myControl Is Nothing Then myControl = New FormEditor
    End Sub

    Protected Overrides Function GetEditControl(ByVal PropertyName As String, ByVal CurrentValue As Object) As System.Windows.Forms.Control

        If myControl Is Nothing Then myControl = New FormEditor

        Dim str As String = ""
        If Not CurrentValue Is Nothing Then str = CurrentValue.ToString()

        ' The grid also calls this while painting (GetEditStyle); an open editor keeps its text.
        If Not myControl.Visible Then myControl.Value = str
        Return myControl

    End Function


    Public Shared ReadOnly Property Editor() As FormEditor
        Get
            If myControl Is Nothing Then myControl = New FormEditor
            Return myControl
        End Get
    End Property

    Protected Overrides Function GetEditedValue(ByVal EditControl As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal OldValue As Object) As Object
        If myControl Is Nothing Then Return OldValue
        If myControl.IsCanceled Then Return OldValue
        Return myControl.Value
    End Function
End Class
