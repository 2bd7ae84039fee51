' Wraps function and scanner objects so a property grid can edit them: each descriptor holds one
' target object and forwards its properties straight to it. The derived descriptors cast that
' object to a more specific type to expose extra fields. The scanner descriptors write the new
' value first and raise Change only when it differs from the current one. The interface at the end
' declares complex-plane matrix access, analysis area, axis type and a BeginUpdate/EndUpdate pair.
Imports System.ComponentModel
Imports Microsoft.DirectX.Direct3D
Imports System.Runtime.InteropServices
Imports System.Drawing.Design
Imports CYSANEX.Math
Imports CYSANEX.Controls
Imports System.Drawing
Imports CYSANEX.GraphOfVisor
Imports garviTor
Imports System.ComponentModel.Design
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.TopLevel.Model
Imports CYSANEX.Laplace
Imports CYSANEX.D3D.File
Imports CYSANEX.D3D
Imports CYSANEX.D3D.Model
Imports CYSANEX.GO
Imports MidRange

''' <summary>
''' Adds an expression property for [Function] targets on top of the base forwarding.
''' </summary>
Public Class FunctionPropertiesDescriptor
    Inherits FunctionPropertiesDescriptorBase
    Sub New(ByVal fn As [Function])
        MyBase.New(fn)
    End Sub

#Region " Custom Properties "

    ''' <summary>
    ''' The Editor attribute makes the grid open FormPropertyEditorUI for this string instead of
    ''' plain text editing.
    ''' </summary>
    <Editor(GetType(FormPropertyEditorUI), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Expresion() As String
        Get
            ' Only the first expression is exposed, and a target that is not a [Function] makes
            ' the cast throw.
            Return CType(intFn, [Function]).Expresions(0)
        End Get
        Set(ByVal Value As String)
            Dim fn As [Function] = CType(intFn, [Function])
            ' The setter writes through Parts(0) while the getter reads Expresions(0), so the two
            ' go through different members.
            fn.Parts(0).Expresion = Value
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Base descriptor that forwards each name and description field to the wrapped FunctionBase, so
''' grid edits change that object in place.
''' </summary>
Public Class FunctionPropertiesDescriptorBase
    Protected intFn As FunctionBase

    Public Sub New(ByVal fn As FunctionBase)
        intFn = fn
    End Sub

#Region " Transfering FunctionBase properties to PropertyGrid "

    Public Property Name() As String
        Get
            Return intFn.Name
        End Get
        Set(ByVal Value As String)
            intFn.Name = Value
        End Set
    End Property
    Public Property BriefDescription() As String
        Get
            Return intFn.BriefDescription
        End Get
        Set(ByVal Value As String)
            intFn.BriefDescription = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return intFn.Description
        End Get
        Set(ByVal Value As String)
            intFn.Description = Value
        End Set
    End Property
    Public Property [NameSpace]() As String
        Get
            Return intFn.NameSpace
        End Get
        Set(ByVal Value As String)
            intFn.NameSpace = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; the setter ignores Nothing and keeps the current target, and the
    ''' getter casts, so it fails for a non-[Function] target.
    ''' </summary>
    <Browsable(False)> Public Property SelectedFunction() As [Function]
        Get
            Return CType(intFn, [Function])
        End Get
        Set(ByVal Value As [Function])
            If Value IsNot Nothing Then
                intFn = Value
            End If
        End Set
    End Property

#End Region

End Class
Public Class ScannerPropertiesDescriptor
    Inherits ScannerPropertiesDescriptorBase

    Sub New(ByVal fn As AdvancedSingleScanner)
        MyBase.New(fn)
    End Sub

    ''' <summary>
    ''' Shadows the base property with the narrower type; through a base-typed reference the base
    ''' version runs and accepts any LinearSingleScanner.
    ''' </summary>
    <Browsable(False)> Public Shadows Property SelectedScanner() As AdvancedSingleScanner
        Get
            Return CType(intSc, AdvancedSingleScanner)
        End Get
        Set(ByVal Value As AdvancedSingleScanner)
            If Value IsNot Nothing Then
                intSc = Value
            End If
        End Set
    End Property

#Region " Custom Properties "

    <Description("Tipo de Paso del Scanner")> _
    Public Property StepType() As TypeOfIncrement
        Get
            Return CType(intSc, AdvancedSingleScanner).TypeOfStep
        End Get
        Set(ByVal Value As TypeOfIncrement)
            ' Exits when the value is unchanged so listeners see no spurious Change.
            If CType(intSc, AdvancedSingleScanner).TypeOfStep = Value Then Exit Property

            CType(intSc, AdvancedSingleScanner).TypeOfStep = Value
            ' Goes through RaiseChange because a VB event can only be raised inside the class that
            ' declares it.
            MyBase.RaiseChange(New EventArgs)
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Holds a LinearSingleScanner and exposes its range and point count, notifying listeners after
''' each real change.
''' </summary>
Public Class ScannerPropertiesDescriptorBase
    Protected intSc As LinearSingleScanner

    Sub New(ByVal fn As LinearSingleScanner)
        intSc = fn
    End Sub

    <Browsable(False)> Public Property SelectedScanner() As LinearSingleScanner
        Get
            Return intSc
        End Get
        Set(ByVal Value As LinearSingleScanner)
            If Value IsNot Nothing Then
                intSc = Value
            End If
        End Set
    End Property

#Region " Custom Properties "
    'Falta tratar el tema de los decimales que se pierden por que la propiedad es entera y no double porque falla el Control updownbox de VisualStudio
    <Description("Intervalo de Escaneo Interno (no modificar de no ser necesario)")> Public Property Range() As RangeF
        Get
            Return intSc.Range
        End Get
        Set(ByVal Value As RangeF)
            ' Relies on RangeF's <> operator; an equal range leaves the scanner untouched and
            ' raises nothing.
            If intSc.Range <> Value Then
                intSc.Range = Value

                RaiseEvent Change(Me, New EventArgs)
            End If
        End Set
    End Property
    <Description("Número de Puntos a utilizar en el Escaneo")> Public Property Points() As Integer
        Get
            Return intSc.NumberOfPoints
        End Get
        Set(ByVal Value As Integer)
            ' For example, setting 100 when NumberOfPoints is 100 does nothing, while 100 to 200
            ' writes 200 and then raises Change once.
            If intSc.NumberOfPoints <> Value Then
                intSc.NumberOfPoints = Value

                RaiseEvent Change(Me, New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Listeners run after the new value is already stored on the scanner.
    ''' </summary>
    Public Event Change(ByVal sender As Object, ByVal e As EventArgs)
    Protected Sub RaiseChange(ByVal e As EventArgs)
        RaiseEvent Change(Me, e)
    End Sub

#End Region

End Class

<CLSCompliant(True)> _
Public Interface ID3DManagable
    ReadOnly Property ComplexPlainMatrix() As Double(,)
    Property AnalisysArea() As Areaf
    Sub SetComplexPlainValue(ByVal value As ComplexUndefinied, ByVal indexX As Integer, ByVal indexY As Integer)
    Sub SetComplexPlainValue(ByVal values As ComplexUndefinied(,))
    Property AxisType() As garviTor.EAxisType
    Property ComplexValueShowed() As ComplexTarget
    Sub BeginUpdate()
    Sub EndUpdate()
End Interface
