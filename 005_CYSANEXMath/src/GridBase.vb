''' <summary>
''' Holds the X and Y grid spacing. ConvertX and ConvertY use the spacing's power of ten to
''' choose the rounding place.
''' </summary>
Public Class GridBase

#Region "Variables"
    Private dx, dy As Single

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Factor is the number of cells per range. For example, ranges 10 and 4 with Factor 20
    ''' give spacings 0.5 and 0.2. Unlike the property setters, the constructors accept any
    ''' value.
    ''' </summary>
    Public Sub New(ByVal RangeX As Single, ByVal RangeY As Single, ByVal Factor As Single)

        dx = RangeX / Factor
        dy = RangeY / Factor

        Initialize()
    End Sub

    Public Sub New(ByVal InitialDx As Single, ByVal InitialDy As Single)

        dx = InitialDx
        dy = InitialDy

        Initialize()
    End Sub

    Protected Sub Initialize()


    End Sub

#End Region

#Region "Propiedades"
    Public Property XSpace() As Single
        Get
            Return dx
        End Get
        Set(ByVal Value As Single)
            If Value > 0 Then
                dx = Value
            Else
                Throw New Exception("must be greater than Zero ")
            End If
        End Set
    End Property

    Public Property YSpace() As Single
        Get
            Return dy
        End Get
        Set(ByVal Value As Single)
            If Value > 0 Then
                dy = Value
            Else
                Throw New Exception("must be greater than Zero ")
            End If
        End Set
    End Property


#End Region


#Region "Step Grid"
    ''' <summary>
    ''' Both axes are scaled together by ten, so converted values gain or lose one decimal place
    ''' per step.
    ''' </summary>
    Public Sub GridDown()

        dx /= 10.0!
        dy /= 10.0!
    End Sub

    Public Sub GridUp()
        dx *= 10.0!
        dy *= 10.0!
    End Sub

#End Region


    ''' <summary>
    ''' Convierte un valor en otro que se adecúe al mallado del eje X
    ''' </summary>
    ''' <param name="x">Valor que se quiere ajustar</param>
    ''' <returns>Valor ajustado a la rejilla</returns>
    Public Function ConvertX(ByVal x As Single) As Single

        ' CInt rounds Log10 to the nearest whole number, so a spacing of 0.01 keeps 2 decimals and
        ' a spacing of 0.5 keeps none.
        Return CSng(Decimales(x, -CInt(System.Math.Log10(dx))))
    End Function


    ''' <summary>
    ''' Convierte un valor en otro que se adecúe al mallado del eje Y
    ''' </summary>
    ''' <param name="y">Valor que se quiere ajustar</param>
    ''' <returns>Valor ajustado a la rejilla</returns>
    Public Function ConvertY(ByVal y As Single) As Single

        Return CSng(Decimales(y, -CInt(System.Math.Log10(dy))))

    End Function


End Class
