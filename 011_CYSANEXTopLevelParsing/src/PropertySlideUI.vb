' Provides a property-grid drop-down editor backed by a SlidePropertyEditor slider. EditValue
' applies any RangeableAttibute bounds to the slider before the base editor opens it, and
' GetEditControl loads the current integer value. When the slider is hidden, its VisibleChanged
' handler records the accepted value and closes the drop-down. GetEditedValue returns the old
' value if the slider was canceled.
Imports CYSANEX.controls

Public Class PropertySlideUI
    Inherits PropertyEditorBase

    Dim WasEdited As Boolean
    Dim intValue As Integer

#Region "MSG- Belong to property grid"
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim Attr As System.Attribute

        'Checking rangable attributes in case to define acceptable value for properties in the slider

        For Each Attr In context.PropertyDescriptor.Attributes
            If TypeOf Attr Is RangeableAttibute Then
                Me.Initialize()
                myControl.Maximum = CType(Attr, RangeableAttibute).Range.Max
                myControl.Minimun = CType(Attr, RangeableAttibute).Range.Min
            End If
        Next

        Return MyBase.EditValue(context, provider, value)
    End Function
#End Region

    Private WithEvents myControl As SlidePropertyEditor

    Public Sub New()
        Initialize()
    End Sub

    Protected Sub Initialize()

        If myControl Is Nothing Then myControl = New SlidePropertyEditor
    End Sub

    Protected Overrides Function GetEditControl(ByVal PropertyName As String, ByVal CurrentValue As Object) As System.Windows.Forms.Control

        Me.Initialize()
        Dim K As Integer
        If Not CurrentValue Is Nothing Then
            Try
                ' A null value leaves K at 0. A value that CInt cannot convert breaks into the
                ' debugger and returns the control without changing its value.
                K = CInt(CurrentValue)
            Catch ex As Exception
                Stop : Return myControl
            End Try
        End If

        myControl.Value = K
        Return myControl
    End Function

    Public ReadOnly Property Editor() As SlidePropertyEditor
        Get
            Me.Initialize()
            Return myControl
        End Get
    End Property

    Protected Overrides Function GetEditedValue(ByVal EditControl As System.Windows.Forms.Control, ByVal PropertyName As String, ByVal OldValue As Object) As Object
        If myControl Is Nothing Then
            If WasEdited = False Then
                Return OldValue
            Else : Return Me.intValue
            End If
        End If

        If myControl.IsCanceled Then Return OldValue
        Return myControl.Value
    End Function

    ''' <summary>
    ''' Runs whenever the slider's visibility changes, and acts only once it is hidden, which both
    ''' of its buttons cause. An accepted value is kept in intValue and WasEdited as a fallback for
    ''' GetEditedValue.
    ''' </summary>
    Private Sub myControl_FormClosing(ByVal sender As Object, ByVal e As System.EventArgs) Handles myControl.VisibleChanged

        If myControl.Visible Then Return

        If myControl.IsCanceled Then
            Me.CloseDropDownWindow()
        Else
            Me.WasEdited = True
            intValue = myControl.Value
            Me.CloseDropDownWindow()
        End If
    End Sub
End Class
