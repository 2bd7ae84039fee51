' Defines named model parameters, integer and single-precision ranges, and a real-axis region.
' ParameterBase keeps its name, namespace and descriptions in a SpaceableDescribible and shares a
' counter and a list of used names across all parameters. The Name setter checks that list through
' CheckName and raises NameChange. Range and RangeF keep Min <= Max through Assign, parse text
' such as (a;b) through DecodeMultiplos, and RangeConverter turns them into and out of text in
' property grids. RealRegion tests the real part of a complex value against a RangeF.
Imports garviTor
Imports System.ComponentModel

''' <summary>
''' Base for named parameters. intCounter and intVarsNames are Shared, so every instance registers
''' its name in one list for the whole process. The naming data for each instance lives in
''' intSpaceDec.
''' </summary>
<Serializable()>
Public MustInherit Class ParameterBase
    Implements IDataChangeEvent, ISpaceable, IDescribible
    Public Event NameChange(ByVal Sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Created in InitializeNameSpace, so it is Nothing until a constructor has run that method,
    ''' and every property below reads through it.
    ''' </summary>
    Protected intSpaceDec As SpaceableDescribible
    ''' <summary>
    ''' Only the parameterless constructor increments it, and its value becomes the numeric suffix
    ''' of the default name.
    ''' </summary>
    Protected Shared intCounter As Counter
    ''' <summary>
    ''' Names registered by all parameters. CheckName rejects any name already in it, and the Name
    ''' setter swaps the old entry for the new one.
    ''' </summary>
    Protected Shared intVarsNames As List(Of String)
    Public Event DataChange(ByVal sender As Object, ByVal e As EventArgs) Implements garviTor.IDataChangeEvent.DataChanged
    ''' <summary>
    ''' Creates the shared counter and name list once for the type, before any constructor reads
    ''' them.
    ''' </summary>
    Shared Sub New()
        If intCounter Is Nothing Then
            intCounter = New Counter
            intVarsNames = New List(Of String)
        End If

    End Sub

    ''' <summary>
    ''' Reports how far the parameterless constructor has advanced the shared counter, not how many
    ''' instances are alive.
    ''' </summary>
    Shared ReadOnly Property Count() As Long
        Get
            Return intCounter.Count
        End Get
    End Property

    ''' <summary>
    ''' Increments first, then builds the name, so the first default parameter is P1 in the
    ''' Parameters namespace and the next is P2. The name is registered without going through
    ''' CheckName.
    ''' </summary>
    Public Sub New()
        Call Initialize()
        Call intCounter.Increment()
        Call InitializeNameSpace("Parameters", "P" & CStr(intCounter.Count))
        ' Only the parameterless and one-argument constructors set this flag. The namespace
        ' constructor leaves it as SpaceableDescribible sets it.
        intSpaceDec.MembersContainer.IsSystemNameSpace = True
    End Sub

    ''' <summary>
    ''' Takes the given name in the Parameters namespace and leaves the counter alone, so later
    ''' default names continue from where they were.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        Call Initialize()
        Call InitializeNameSpace("Parameters", Name)
        intSpaceDec.MembersContainer.IsSystemNameSpace = True
    End Sub

    Public Sub New(ByVal [NameSpace] As String, ByVal Name As String)
        Call Initialize()
        Call InitializeNameSpace([NameSpace], Name)
    End Sub

    ''' <summary>
    ''' Re-creates the shared state only when it is Nothing. InitializeNameSpace adds to
    ''' intVarsNames right after this, so an override must leave the list non-null.
    ''' </summary>
    Protected Overridable Sub Initialize()
        If intCounter Is Nothing Then
            intVarsNames = New List(Of String)
            intCounter = New Counter
        End If

    End Sub

    Protected Overridable Sub InitializeNameSpace(ByVal Name As String)
        Call InitializeNameSpace("Parameters", Name)
    End Sub

    ''' <summary>
    ''' Must run before any property that reads intSpaceDec. The name is appended even if it is
    ''' already present, so the list can hold the same name twice.
    ''' </summary>
    Protected Overridable Sub InitializeNameSpace(ByVal [NameSpace] As String, ByVal Name As String)
        intSpaceDec = New SpaceableDescribible(Me, [NameSpace], Name)
        intVarsNames.Add(Name)
    End Sub

    Overridable Property Name() As String Implements garviTor.ISpaceable.Name
        Get
            Return intSpaceDec.Name
        End Get
        Set(ByVal Value As String)
            ' CheckName returns True on failure, so the setter exits unchanged for an empty,
            ' Nothing or taken name. Assigning the current name again is rejected too, because it
            ' is already in the list.
            If Me.CheckName(Value) Then Exit Property
            ' Remove drops one occurrence of the old name before the new one is added, which frees
            ' the old name for other parameters.
            intVarsNames.Remove(intSpaceDec.Name)
            intSpaceDec.Name = Value
            intVarsNames.Add(Value)
            ' Raised only after both the shared list and intSpaceDec hold the new name.
            RaiseEvent NameChange(Me, New EventArgs)
        End Set
    End Property

    Overridable Property BriefDescription() As String Implements garviTor.IDescribible.BriefDescription
        Get
            Return intSpaceDec.BriefDescription
        End Get
        Set(ByVal Value As String)
            intSpaceDec.BriefDescription = Value
        End Set
    End Property

    Overridable Property Description() As String Implements garviTor.IDescribible.Description
        Get
            Return intSpaceDec.Description
        End Get
        Set(ByVal value As String)
            intSpaceDec.Description = value
        End Set
    End Property

    ReadOnly Property FullName() As String Implements garviTor.ISpaceable.FullName
        Get
            Return intSpaceDec.FullName
        End Get
    End Property

    Property [NameSpace]() As String Implements garviTor.ISpaceable.NameSpace
        Get
            Return intSpaceDec.NameSpace
        End Get
        Set(ByVal value As String)
            intSpaceDec.NameSpace = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the name is unacceptable, after posting an error through MessageManager.
    ''' False means the name may be used. The lookup uses List.Contains with default string
    ''' equality, so it is case-sensitive.
    ''' </summary>
    Protected Function CheckName(ByVal Value As String) As Boolean
        ' In Visual Basic a Nothing string compares equal to "", so the first test already catches
        ' Nothing.
        If Value = "" OrElse Value Is Nothing Then
            Call MessageManager.Send(Me, New MessageEventArgs("Name Can't be Nothing", MessageEventArgs.EMessageType.tError))
            Return True
        ElseIf ParameterBase.intVarsNames.Contains(Value) Then
            Call MessageManager.Send(Me, New MessageEventArgs("Name already exist", MessageEventArgs.EMessageType.tError))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' RaiseEvent only works inside the declaring class, so derived classes raise NameChange
    ''' through this method.
    ''' </summary>
    Protected Overridable Sub RaiseNameChanged(ByVal e As System.EventArgs)
        RaiseEvent NameChange(Me, e)
    End Sub

    ''' <summary>
    ''' Lets derived classes such as RealParameter raise DataChange.
    ''' </summary>
    Protected Overridable Sub RaiseDataChanged(ByVal e As System.EventArgs)
        RaiseEvent DataChange(Me, e)
    End Sub


End Class

Public Class RealParameter
    Inherits ParameterBase
    Protected intValue As Single

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal Name As String)
        MyBase.New(Name)
    End Sub

    <Category("Values")> _
    Overridable Property Value() As Single
        Get
            Return intValue
        End Get
        Set(ByVal value As Single)
            ' Returns before raising DataChange when the new value equals the stored one, so
            ' listeners hear only real changes.
            If intValue = value Then Exit Property
            intValue = value
            Call RaiseDataChanged(New EventArgs)
        End Set
    End Property

End Class


''' <summary>
''' Integer interval kept with intMin &lt;= intMax. The attribute lets designers edit it as text
''' such as (2;5).
''' </summary>
<TypeConverter(GetType(RangeConverter))> _
Public Structure Range

    Private intMin As Integer
    Private intMax As Integer

    ''' <summary>
    ''' Arguments may come in either order: New Range(5, 2) stores Min 2 and Max 5.
    ''' </summary>
    Sub New(ByVal A As Integer, ByVal B As Integer)
        Assign(A, B)
    End Sub

    ''' <summary>
    ''' If parsing fails, a critical message is sent and both bounds keep their default of zero.
    ''' </summary>
    Sub New(ByVal Expresion As String)
        If Not Me.Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.tCritical))

    End Sub

    Property Max() As Integer
        Get
            Return intMax
        End Get
        Set(ByVal Value As Integer)
            ' The new value is reordered through Assign. For example, (2;5) with Max set to 1
            ' becomes (1;2), so the written value ends up as Min.
            Call Assign(intMin, Value)
        End Set
    End Property

    Property Min() As Integer
        Get
            Return intMin
        End Get
        Set(ByVal Value As Integer)
            ' Keeps the current Max and reorders. For example, (2;5) with Min set to 7 becomes
            ' (5;7).
            Call Assign(intMax, Value)
        End Set
    End Property

    Property Expresion() As String
        Get

            ' Unlike ToString, which writes plain integers, this formats each bound through
            ' Multiplos. The setter reads the text back with Parse.
            Return "(" & Multiplos(intMin, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas) & ";" & Multiplos(intMax, 2, BVStrMath.TypeOfDecimales.TCifrasSignificativas) & ")"
        End Get
        Set(ByVal value As String)
            ' The result of Parse is ignored, so text that cannot be parsed leaves the previous
            ' bounds in place.
            Me.Parse(value)
        End Set
    End Property

    ReadOnly Property dx() As Integer
        Get
            Return intMax - intMin
        End Get
    End Property

    ReadOnly Property Center() As Integer
        Get
            ' The Double product is converted back to Integer with half-to-even rounding. For
            ' example, (1;4) gives 2.5 and returns 2, while (1;2) gives 1.5 and also returns 2.
            Return 0.5 * (intMax + intMin)
        End Get
    End Property

    ReadOnly Property IsNull() As Boolean
        Get
            ' True for any zero-width interval, including the default (0;0).
            Return intMax = intMin
        End Get
    End Property

    Private Shared Sub Swap(ByRef A As Integer, ByRef B As Single)
        Dim tmp As Integer = A
        A = B
        B = tmp
    End Sub

    ''' <summary>
    ''' Every constructor, setter and parser stores bounds through this method, which keeps intMin
    ''' &lt;= intMax.
    ''' </summary>
    Private Sub Assign(ByVal A As Integer, ByVal B As Integer)
        If A > B Then
            intMax = A
            intMin = B
        Else
            intMax = B
            intMin = A
        End If
    End Sub

    Public Function Contains(ByVal s As Integer) As Boolean
        ' Both bounds are inclusive: (2;5) contains 2 and 5 but not 6.
        If s < intMin OrElse s > intMax Then Return False Else Return True
    End Function

    Overrides Function ToString() As String
        Return "(" & intMin.ToString & ";" & intMax.ToString & ")"
    End Function

    ''' <summary>
    ''' Trims the text, strips the surrounding parentheses if present, and splits at the first
    ''' semicolon. Each part is decoded with DecodeMultiplos, and the bounds are stored only if both
    ''' parts are numeric. Any failure, including an exception from a Nothing argument, returns
    ''' False and leaves the range unchanged.
    ''' </summary>
    Function Parse(ByVal str As String) As Boolean
        Dim expMin As String
        Dim expMax As String
        Dim Val As String
        Try
            str = str.Trim
            If (Left(str, 1) = "(" And Right(str, 1) = ")") Then

                ' Drops the first and last characters, so "(2;5)" becomes "2;5".
                Val = Mid(str, 2, str.Length - 2)
            Else
                Val = str
            End If

            If Val.Contains(";") Then
                expMin = Val.Remove(Val.IndexOf(";"))
                expMin = DecodeMultiplos(expMin)
                ' The shared BVStrMath.Error flag is read after each decode, and a set flag ends
                ' parsing with False.
                If BVStrMath.Error Then Return False
                If IsNumeric(expMin) Then
                    expMax = Val.Substring(Val.IndexOf(";") + 1)
                    expMax = DecodeMultiplos(expMax)
                    If BVStrMath.Error Then Return False
                    If IsNumeric(expMax) Then
                        ' CInt rounds half to even, so decoded parts 1.5 and 2.5 would both be
                        ' stored as 2.
                        Call Me.Assign(CInt(expMin), CInt(expMax))
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the instance Parse, but it does not trim first and writes the result into the
    ''' caller's variable through ByRef.
    ''' </summary>
    Shared Function Parse(ByVal str As String, ByRef rng As Range) As Boolean
        Dim expMin As String
        Dim expMax As String
        Dim Val As String
        Try

            If (Left(str, 1) = "(" And Right(str, 1) = ")") Then
                Val = Mid(str, 2, str.Length - 2)
            Else
                Val = str
            End If

            If Val.Contains(";") Then
                expMin = Val.Remove(Val.IndexOf(";"))
                expMin = DecodeMultiplos(expMin)
                If BVStrMath.Error Then Return False
                If IsNumeric(expMin) Then
                    expMax = Val.Substring(Val.IndexOf(";") + 1)
                    expMax = DecodeMultiplos(expMax)
                    If BVStrMath.Error Then Return False
                    If IsNumeric(expMax) Then
                        rng.Assign(CInt(expMin), CInt(expMax))
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Compares both bounds. Because Assign orders them, New Range(2, 5) and New Range(5, 2)
    ''' compare equal.
    ''' </summary>
    Shared Operator <>(ByVal R1 As Range, ByVal R2 As Range) As Boolean
        Return R1.Max <> R2.Max OrElse R1.Min <> R2.Min
    End Operator

    Shared Operator =(ByVal R1 As Range, ByVal R2 As Range) As Boolean
        Return R1.Max = R2.Max AndAlso R1.Min = R2.Min
    End Operator

End Structure

''' <summary>
''' Converts between text and Range or RangeF for designers. Both structures carry this same
''' converter.
''' </summary>
Public Class RangeConverter
    Inherits StringConverter

    ' Methods
    Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If (sourceType Is GetType(String)) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If (TypeOf value Is String) Then
            Try
                Dim str2 As String = CStr(value)
                ' The target type is known only from the property being edited. A Range property
                ' parses the text as integers; anything else, including no context at all, parses
                ' it as a RangeF.
                If context IsNot Nothing AndAlso context.PropertyDescriptor IsNot Nothing AndAlso context.PropertyDescriptor.PropertyType Is GetType(Range) Then
                    Dim rngI As New Range
                    If rngI.Parse(str2) Then
                        Return rngI
                    End If
                    ' On parse failure the string goes to the base StringConverter instead of
                    ' becoming a Range.
                    Return MyBase.ConvertFrom(context, culture, value)
                End If
                Dim rng As New RangeF
                If rng.Parse(str2) Then
                    Return rng
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            Catch ex As Exception
                Return MyBase.ConvertFrom(context, culture, value)
            End Try
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If (destinationType Is GetType(String)) Then
            If TypeOf value Is Range Then
                ' Uses Expresion, the same text form that ConvertFrom parses back.
                Return DirectCast(value, Range).Expresion
            End If
            ' DirectCast throws if value is not a Range or RangeF.
            Dim rng2 As RangeF = DirectCast(value, RangeF)
            Return rng2.Expresion
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class

''' <summary>
''' Single-precision counterpart of Range, with the same ordering rule kept by its own Assign.
''' </summary>
<TypeConverter(GetType(RangeConverter))> _
Public Structure RangeF

    Private intMin As Single
    Private intMax As Single

    Sub New(ByVal A As Single, ByVal B As Single)
        Assign(A, B)
    End Sub

    Sub New(ByVal Expresion As String)
        ' If parsing fails, a critical message is sent and both bounds stay zero.
        If Not Me.Parse(Expresion) Then MessageManager.Send(GetType(Range).ToString, New MessageEventArgs("Invalid range expresion", MessageEventArgs.EMessageType.tCritical))
    End Sub

    Property Max() As Single
        Get
            Return intMax
        End Get
        Set(ByVal Value As Single)
            ' Same reordering as Range: a value below the current Min becomes the new Min.
            Call Assign(intMin, Value)
        End Set
    End Property

    Property Min() As Single
        Get
            Return intMin
        End Get
        Set(ByVal Value As Single)
            Call Assign(intMax, Value)
        End Set
    End Property

    Property Expresion() As String
        Get

            ' CStr follows the current culture, so the decimal separator in this text depends on
            ' machine settings.
            Return "(" & CStr(intMin) & ";" & CStr(intMax) & ")"
        End Get
        Set(ByVal value As String)
            Me.Parse(value)
        End Set
    End Property

    ReadOnly Property dx() As Single
        Get
            Return intMax - intMin
        End Get
    End Property

    ReadOnly Property Center() As Single
        Get
            ' No rounding here, unlike Range: (1;4) gives 2.5.
            Return 0.5 * (intMax + intMin)
        End Get
    End Property

    ReadOnly Property IsNull() As Boolean
        Get
            Return intMax = intMin
        End Get
    End Property

    Private Shared Sub Swap(ByRef A As Single, ByRef B As Single)
        Dim tmp As Single = A
        A = B
        B = tmp
    End Sub

    Private Sub Assign(ByVal A As Single, ByVal B As Single)
        If A > B Then
            intMax = A
            intMin = B
        Else
            intMax = B
            intMin = A
        End If
    End Sub

    Public Function Contains(ByVal s As Double) As Boolean
        ' Inclusive at both ends, like Range. The Double argument is compared against the Single
        ' bounds widened to Double.
        If s >= intMin AndAlso s <= intMax Then Return True Else Return False
    End Function

    ''' <summary>
    ''' With EncodeMultiplos the bounds go through Multiplos first. Either way the separator is "; "
    ''' with a space, and returnParentesis False leaves out the outer parentheses.
    ''' </summary>
    Overloads Function ToString(ByVal EncodeMultiplos As Boolean, Optional ByVal returnParentesis As Boolean = True) As String

        Dim str As String
        If EncodeMultiplos Then
            str = Multiplos(intMin.ToString, 6, BVStrMath.TypeOfDecimales.TCifrasSignificativas) & "; " & Multiplos(intMax.ToString, 6, BVStrMath.TypeOfDecimales.TCifrasSignificativas)
        Else
            str = intMin.ToString & "; " & intMax.ToString
        End If
        If returnParentesis Then Return "(" & str & ")" Else Return str
    End Function

    Overrides Function ToString() As String
        ' Plain numbers in parentheses, such as (1; 2.5) under a culture that uses a point as
        ' decimal separator.
        Return Me.ToString(False, True)
    End Function

    Function Parse(ByVal str As String) As Boolean
        Dim expMin As String
        Dim expMax As String
        Dim Val As String
        Try
            str = str.Trim
            If (Left(str, 1) = "(" And Right(str, 1) = ")") Then

                Val = Mid(str, 2, str.Length - 2)
            Else
                Val = str
            End If

            If Val.Contains(";") Then
                expMin = Val.Remove(Val.IndexOf(";"))
                expMin = DecodeMultiplos(expMin)
                If BVStrMath.Error Then Return False
                If IsNumeric(expMin) Then
                    expMax = Val.Substring(Val.IndexOf(";") + 1)
                    expMax = DecodeMultiplos(expMax)
                    If BVStrMath.Error Then Return False
                    If IsNumeric(expMax) Then
                        ' CSng keeps fractions, so decoded parts 1.5 and 2.5 are stored as
                        ' (1.5;2.5).
                        Call Me.Assign(CSng(expMin), CSng(expMax))
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shared variant that writes into the caller's RangeF. Like the shared Range.Parse, it does
    ''' not trim first.
    ''' </summary>
    Shared Function Parse(ByVal str As String, ByRef rng As RangeF) As Boolean
        Dim expMin As String
        Dim expMax As String
        Dim Val As String
        Try

            If (Left(str, 1) = "(" And Right(str, 1) = ")") Then

                Val = Mid(str, 2, str.Length - 2)
            Else
                Val = str
            End If

            If Val.Contains(";") Then
                expMin = Val.Remove(Val.IndexOf(";"))
                expMin = DecodeMultiplos(expMin)
                If BVStrMath.Error Then Return False
                If IsNumeric(expMin) Then
                    expMax = Val.Substring(Val.IndexOf(";") + 1)
                    expMax = DecodeMultiplos(expMax)
                    If BVStrMath.Error Then Return False
                    If IsNumeric(expMax) Then
                        rng.Assign(CSng(expMin), CSng(expMax))
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    Shared Operator <>(ByVal R1 As RangeF, ByVal R2 As RangeF) As Boolean
        Return R1.Max <> R2.Max OrElse R1.Min <> R2.Min
    End Operator

    Shared Operator =(ByVal R1 As RangeF, ByVal R2 As RangeF) As Boolean
        Return R1.Max = R2.Max AndAlso R1.Min = R2.Min
    End Operator

End Structure

''' <summary>
''' Marks a class with a VariableMain value, which IsRealMain reads back.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class RealVariableIsMainAttribute
    Inherits System.Attribute
    Public IsRealMainVariable As VariableMain

    Public Sub New(ByVal RealIsMainVar As VariableMain)
        IsRealMainVariable = RealIsMainVar
    End Sub

    ''' <summary>
    ''' Returns the value from the first RealVariableIsMainAttribute on the object's runtime class.
    ''' Objects that are not ICalcU, and classes without the attribute, give UnKnown.
    ''' </summary>
    Public Shared Function IsRealMain(ByVal o As Object) As VariableMain
        If TypeOf o Is ICalcU Then

            Dim tVar As Type = o.GetType()
            ' False skips attributes declared on base classes, so a derived class must carry its
            ' own.
            Dim info() As Object = tVar.GetCustomAttributes(False)

            For i As Integer = 0 To info.Length - 1
                If TypeOf info(i) Is RealVariableIsMainAttribute Then
                    Return DirectCast(info(i), RealVariableIsMainAttribute).IsRealMainVariable
                End If
            Next
            Return VariableMain.UnKnown
        Else
            Return VariableMain.UnKnown
        End If
    End Function
End Class

''' <summary>
''' A region defined only by the real part lying within a RangeF; the imaginary part is never
''' examined.
''' </summary>
Public Class RealRegion
    Implements IComplexRegion
    Protected intRegion As RangeF


#Region " Constructors "
    Sub New(ByVal Region As RangeF)
        ' RangeF is a structure, so the region keeps its own copy, and later changes to the
        ' caller's variable do not move it.
        intRegion = Region
    End Sub
#End Region

    ''' <summary>
    ''' Both ends are excluded. For the region (0;1), a real part of 1 is not inside; IsAtLimit
    ''' reports that case instead.
    ''' </summary>
    Function IsInTo(ByVal c As ComplexUndefinied) As Boolean Implements IComplexRegion.IsInTo
        If c.Real < intRegion.Max AndAlso c.Real > intRegion.Min Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Same strict test for a plain real number, compared against the Single bounds widened to
    ''' Double.
    ''' </summary>
    Function IsInTo(ByVal r As Double) As Boolean

        If r < intRegion.Max AndAlso r > intRegion.Min Then Return True Else Return False
    End Function

    Function IsAtLimit(ByVal c As ComplexUndefinied) As Boolean Implements IComplexRegion.IsAtLimit
        ' Uses exact equality, so a real part that differs from Min or Max by rounding is not at
        ' the limit.
        If c.Real = intRegion.Max OrElse c.Real = intRegion.Min Then Return True Else Return False
    End Function

End Class
