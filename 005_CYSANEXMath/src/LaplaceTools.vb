''' <summary>
''' Compares singularities in three ways. CompareRange compares values within a tolerance set by
''' ErrorMargin, read either as an absolute amount or as a percentage. IsEqual and IsConjugate match
''' on value and also require the same pole/zero type. CompareSings classifies a pair as equal,
''' cancelling or conjugate, depending on whether each one has a linked partner.
''' </summary>
Public Class LaplaceTools

#Region "Variables/Propiedades"

    ''' <summary>
    ''' With the default margin of 0, CompareRange asks BVMathFunctions for a zero tolerance.
    ''' </summary>
    Private intErrorMargin As Single = 0
    Private intErrorMarginIsPorcentual As Boolean = True

    Public Enum ESingCompareResult
        None
        Equal
        Conjugated
        ConjugatedAndApareated 'Es a la vez conjugado y equidista del origen (Pero no estan cancelados)
        ConjugatedAndApareatedAndCancelated 'Es a la vez conjugado y equidista del origen (ESTA CANCELADO)
        ConjugatedButDisApareated 'ES conjugado con otro 
        Cancelated
    End Enum

    Public Property ErrorMargin() As Single
        Get
            Return intErrorMargin
        End Get
        Set(ByVal Value As Single)
            ' Negative margins are dropped silently and the previous margin stays.
            If Value >= 0 Then intErrorMargin = Value
        End Set
    End Property

    Public Property ErrorMarginIsPorcentual() As Boolean
        Get
            Return intErrorMarginIsPorcentual
        End Get
        Set(ByVal Value As Boolean)
            intErrorMarginIsPorcentual = Value
        End Set
    End Property

#End Region

#Region "Funciones Analiticas"

    Public Function CompareRange(ByVal S1 As Singularity, ByVal S As Singularity) As Boolean

        If ErrorMarginIsPorcentual Then
            ' In percentage mode the tolerance scales with the module of the second argument only.
            ' For example, a margin of 5 and a module of 20 give 5 × 20 × 0.01 = 1. Swapping the
            ' arguments can change the result.
            Return BVMathFunctions.CompareRange(S1.Value, S.Value, intErrorMargin * S.Module * 0.01!)
        Else
            Return BVMathFunctions.CompareRange(S1.Value, S.Value, intErrorMargin)
        End If

    End Function

#End Region

#Region "Funciones MATEMATICAS de LAPLACE"

    Public Function IsEqual(ByVal A As Singularity, ByVal B As Singularity) As Boolean
        If A.Value.IsEqual(B.Value) Then
            If A.SingularitieType = B.SingularitieType Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function IsConjugate(ByVal A As Singularity, ByVal B As Singularity) As Boolean
        If A.Value.IsConjugate(B.Value) Then
            If A.SingularitieType = B.SingularitieType Then
                Return True
            End If
        End If

        Return False
    End Function

#End Region


    ''' <summary>
    ''' Equality is checked before conjugacy, so a pair matched by both checks takes the equality
    ''' branch. Unlike IsEqual, a type mismatch on equal values is reported as Cancelated rather
    ''' than rejected.
    ''' </summary>
    Public Function CompareSings(ByVal A As Singularity, ByVal B As Singularity) As ESingCompareResult
        If A.Value.IsEqual(B.Value) Then
            ' AndAlso binds tighter than OrElse, so this holds when both have a partner or neither
            ' does. A pair where only one is linked gives None even though the values are equal.
            If Not A.IsConjugated AndAlso Not B.IsConjugated _
            OrElse (A.IsConjugated AndAlso B.IsConjugated) Then
                If A.SingularitieType = B.SingularitieType Then
                    Return ESingCompareResult.Equal
                Else
                    Return ESingCompareResult.Cancelated
                End If
            Else
                Return ESingCompareResult.None
            End If
        ElseIf A.Value.IsConjugate(B.Value) Then
            ' Both linked means the pair is matched by their partner links. A pole and a zero in
            ' that state are reported as cancelled.
            If A.IsConjugated AndAlso B.IsConjugated Then
                If A.SingularitieType = B.SingularitieType Then
                    Return ESingCompareResult.ConjugatedAndApareated
                Else
                    Return ESingCompareResult.ConjugatedAndApareatedAndCancelated
                End If
            Else
                ' With neither linked the values just mirror each other. With exactly one linked,
                ' the pair mirrors but is not partnered.
                If Not A.IsConjugated AndAlso Not B.IsConjugated Then
                    Return ESingCompareResult.Conjugated
                Else
                    Return ESingCompareResult.ConjugatedButDisApareated
                End If
            End If
        Else
            Return ESingCompareResult.None
        End If
    End Function

End Class
