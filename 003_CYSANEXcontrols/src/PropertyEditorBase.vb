' Serves as a base for property-grid editors whose subclasses supply the editing control and read
' the value back from it. GetEditControl is called both to choose the edit style and to build the
' control that is shown. A Form is shown modally, and any other control is shown as a drop-down,
' through the editor service stored in IEditorService. An Escape press seen in PreviewKeyDown
' makes EditValue keep the old value. Otherwise the subclass's GetEditedValue result is returned.
Option Strict On
Option Explicit On

Imports System
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design


Public MustInherit Class PropertyEditorBase : Inherits UITypeEditor

	Protected IEditorService As IWindowsFormsEditorService

	Private WithEvents m_EditControl As Control
	Private m_EscapePressed As Boolean

	Protected MustOverride Function GetEditControl(ByVal PropertyName As String, ByVal CurrentValue As Object) As Control
	Protected MustOverride Function GetEditedValue(ByVal EditControl As Control, ByVal PropertyName As String, ByVal OldValue As Object) As Object

	Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

		Try
			' A control is built only to test its type. Any exception, including a null context,
			' falls through to DropDown.
			Dim EditControl As Control = Me.GetEditControl(context.PropertyDescriptor.Name, context.PropertyDescriptor.GetValue(context.Instance))
			If TypeOf EditControl Is Form Then
				Return UITypeEditorEditStyle.Modal
			End If
		Catch
		End Try
		Return UITypeEditorEditStyle.DropDown
	End Function

	Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

		Try
       If context IsNot Nothing AndAlso provider IsNot Nothing Then
         IEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
         If IEditorService IsNot Nothing Then
           Dim PropertyName As String = context.PropertyDescriptor.Name
           m_EditControl = GetEditControl(PropertyName, value)

           If m_EditControl IsNot Nothing Then

             ' The flag is cleared before each display, so an Escape from an earlier edit does not
             ' discard this one.
             m_EscapePressed = False
             If TypeOf m_EditControl Is Form Then
               ' Both calls block until the dialog or drop-down closes, so the value is read only
               ' after editing ends.
               IEditorService.ShowDialog(CType(m_EditControl, Form))
             Else
               IEditorService.DropDownControl(m_EditControl)
             End If
             If Me.m_EscapePressed Then
               Return value
             Else
               Return Me.GetEditedValue(m_EditControl, PropertyName, value)
             End If
           End If
         End If
       End If
		Catch ex As Exception
		End Try
		' This is reached when the context, provider, editor service or control is missing, or
		' when an exception was swallowed. The base class then decides the result.
		Return MyBase.EditValue(context, provider, value)
	End Function

	Public Function GetIWindowsFormsEditorService() As IWindowsFormsEditorService
		Return IEditorService
	End Function

	''' <summary>
	''' Lets a subclass's control close the drop-down once a choice is made. It does nothing before
	''' EditValue has obtained a service.
	''' </summary>
	Public Sub CloseDropDownWindow()
     If IEditorService IsNot Nothing Then
       IEditorService.CloseDropDown()
     End If
	End Sub

	Private Sub m_EditControl_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_EditControl.PreviewKeyDown
		If e.KeyCode = Keys.Escape Then
			Me.m_EscapePressed = True
		End If
	End Sub

End Class
