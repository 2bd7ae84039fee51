' Turns a numeric value into a color by looking it up in a vertical color-scale bitmap. The bitmap
' is loaded from a file in the current directory, loaded from an embedded rainbow resource, or
' drawn in memory as five stacked gradient bands. Each of these loaders also sets the translator's
' output range to the middle 90% of the bitmap height. A ScaleTranslator maps a value from its
' input range (set through Reset) to a bitmap row, and the color is read at the pixel column
' chosen by OffsetY, with black returned when the row is out of range or any step throws. RGBGhost
' stands apart and blends a packed RGB value either toward white or toward a percentage.
Option Explicit On 
Option Strict On
Imports System.Drawing
Imports garviTor.Drawing
Imports CYSANEX.Math
Imports garviTor

Public Class RGBFunctions
    Public Const ColorFileDefault As String = "Colorscale.bmp"
    Public Const ColorFileAngleDefault As String = "ColorAngle.bmp"

    ''' <summary>
    ''' Palette choice; CreatedGradient picks its brushes from this field, so it must be set before
    ''' that method runs.
    ''' </summary>
    Protected intColorGradient As EColorGradient
    Protected intEditBmp As EditableBitmap
    Protected BMP As Bitmap
    ''' <summary>
    ''' Pixel column sampled by RGBEscPictColor, stored in pixels even though the OffsetY property
    ''' exposes it as a percentage.
    ''' </summary>
    Protected intOffsetY As Integer
    Protected ColorFile As String

    Public Enum EColorCompresionType
        None
        Top
        Bottom
    End Enum

    Protected intCompresionType As EColorCompresionType
    ''' <summary>
    ''' Shared by every lookup and every range property; each bitmap loader overwrites its
    ''' OutputRange with the 5%–95% band of the new bitmap's height.
    ''' </summary>
    Protected intRGBSetup As ScaleTranslator

    ''' <summary>
    ''' Initialize runs first so the translator exists when CreatedGradient sets its output range.
    ''' </summary>
    Public Sub New()
        Call Initialize()
        intColorGradient = EColorGradient.Fire
        Call CreatedGradient()
    End Sub

    ''' <summary>
    ''' When the file is missing, loadFileColor has already substituted the embedded rainbow bitmap
    ''' before returning False.
    ''' </summary>
    Public Sub New(ByVal ColorFileName As String)
        Call Initialize()
        ColorFile = ColorFileName

        If loadFileColor(ColorFileName) = False AndAlso BMP Is Nothing Then
            Call CreatedGradient()
        End If
    End Sub

    ''' <summary>
    ''' Column 50 is a raw pixel column and not a percentage; on a 100-pixel-wide bitmap OffsetY
    ''' then reads back as 51.
    ''' </summary>
    Private Sub Initialize()


        intRGBSetup = New ScaleTranslator()
        intOffsetY = 50
        intCompresionType = EColorCompresionType.None
    End Sub

    Public Property Gamma() As Integer
        Get
            Return intRGBSetup.Gamma
        End Get
        Set(ByVal Value As Integer)
            intRGBSetup.Gamma = Value
        End Set
    End Property

    Public Property CompresionType() As EColorCompresionType
        Get
            Return intCompresionType
        End Get

        Set(ByVal Value As EColorCompresionType)
            ' Only an actual change rewrites Gamma, so assigning the current type again keeps any
            ' value set through the Gamma property. None, Top and Bottom map to 127, 130 and 124.
            If intCompresionType <> Value Then
                intCompresionType = Value
                If Value = EColorCompresionType.None Then
                    intRGBSetup.Gamma = 127
                ElseIf Value = EColorCompresionType.Top Then
                    intRGBSetup.Gamma = 130
                Else
                    intRGBSetup.Gamma = 124
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Converts between a percentage and a pixel column over Width - 2 pixels. For a 100-wide
    ''' bitmap, setting 50 stores CInt(98 * 50 / 100) = 49, and reading gives CInt(49 * 100 / 98) =
    ''' 50.
    ''' </summary>
    Public Property OffsetY() As Integer
        Get
            Return CInt(intOffsetY * 100 / (BMP.Width - 2))
        End Get
        Set(ByVal Value As Integer)
            ' Values above 100 clamp to the last usable column (Width - 2), and negative values
            ' clamp to column 1.
            If Not (Value > 100 OrElse Value < 0) Then
                intOffsetY = CInt((BMP.Width - 2) * Value / 100)
            ElseIf Value > 100 Then
                intOffsetY = BMP.Width - 2
            Else
                intOffsetY = 1
            End If

        End Set
    End Property

    Public Property ColorGradient() As EColorGradient
        Get
            Return intColorGradient
        End Get
        Set(ByVal Value As EColorGradient)
            ' The old bitmap is disposed before any branch runs, so each branch must leave a new
            ' bitmap in BMP.
            BMP.Dispose()
            BMP = Nothing
            If Value = EColorGradient.Custom Then
                ' If the default file is absent, loadFileColor loads the rainbow instead, which
                ' leaves the gradient set to Rainbow rather than Custom.
                Dim lbl As Boolean = Me.loadFileColor(ColorFileDefault)
                If lbl = True Then
                    intColorGradient = Value
                End If
            ElseIf Value = EColorGradient.Rainbow Then
                LoadRainbow()
            Else
                ' Assigned before CreatedGradient because that method reads the field to choose
                ' its colors.
                intColorGradient = Value
                Call CreatedGradient()
            End If
        End Set
    End Property

    Public Property PaternFileName() As String
        Get
            Return ColorFile
        End Get
        Set(ByVal Value As String)
            ColorFile = Value
            If Not BMP Is Nothing Then BMP.Dispose()
            ' On failure the name is cleared, and BMP then holds the rainbow bitmap loaded inside
            ' loadFileColor.
            If loadFileColor(ColorFile) = False Then
                ColorFile = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the name against Environment.CurrentDirectory. On success it also wraps the bitmap
    ''' for editing and marks the gradient as Custom. When the file is missing, it loads the rainbow
    ''' and returns the Boolean default, False.
    ''' </summary>
    Private Function loadFileColor(ByVal ColorFileName As String) As Boolean
        If IO.File.Exists(Environment.CurrentDirectory & "\" & ColorFileName) Then
            BMP = New Bitmap(Environment.CurrentDirectory & "\" & ColorFileName)
            intEditBmp = New EditableBitmap(BMP)
            ' Keeps lookups off the top and bottom 5% of the image; a 200-pixel-tall file gives
            ' the row range 10 to 190.
            intRGBSetup.OutputRange = New RangeF(CSng(BMP.Height * 0.05), CSng(BMP.Height * 0.95))
            intColorGradient = EColorGradient.Custom
            Return True
        Else
            Call LoadRainbow()
        End If
    End Function

    Private Sub LoadRainbow()
        ' The Bitmap(Type, String) constructor reads a manifest resource scoped to this type's
        ' namespace, so no file on disk is involved.
        BMP = New Bitmap(Me.GetType(), "ColorScale.bmp")
        intColorGradient = EColorGradient.Rainbow
        intRGBSetup.OutputRange = New RangeF(CSng(BMP.Height * 0.05), CSng(BMP.Height * 0.95))
    End Sub

    ''' <summary>
    ''' Draws five 100×100 vertical gradient bands stacked into a 100×500 bitmap. Each band's end
    ''' color is the next band's start color, so the scale runs continuously. The output range
    ''' becomes 25 to 475.
    ''' </summary>
    Private Sub CreatedGradient()
        Dim intPosition As Single
        Dim intPositionY As Single
        Const intBMPX As Integer = 100
        Const intBMPY As Integer = 100
        Dim bandBrushes(4) As System.Drawing.Drawing2D.LinearGradientBrush
        Dim intContador As Integer

        intPositionY = 0
        intPosition = intPositionY
        ' The band count comes from the array bound, 4 + 1 = 5, so the bitmap height follows the
        ' number of brushes.
        intContador = bandBrushes.GetUpperBound(0) + 1

        BMP = New Bitmap(intBMPX, intContador * intBMPY)
        intEditBmp = New EditableBitmap(BMP)
        Dim gh As Graphics = Graphics.FromImage(BMP)

        If intColorGradient = EColorGradient.Emerald Then
            bandBrushes(0) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Red, System.Drawing.Color.Orange, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(1) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Orange, System.Drawing.Color.Yellow, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(2) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Yellow, System.Drawing.Color.YellowGreen, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(3) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.YellowGreen, System.Drawing.Color.Green, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(4) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Green, System.Drawing.Color.DarkGreen, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        ElseIf intColorGradient = EColorGradient.Fire Then
            bandBrushes(0) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.White, System.Drawing.Color.Yellow, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(1) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Yellow, System.Drawing.Color.Orange, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(2) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Orange, System.Drawing.Color.Red, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(3) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Red, System.Drawing.Color.Brown, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(4) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Brown, System.Drawing.Color.Black, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        Else
            bandBrushes(0) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Blue, System.Drawing.Color.DeepSkyBlue, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(1) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.DeepSkyBlue, System.Drawing.Color.SkyBlue, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(2) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.SkyBlue, System.Drawing.Color.Turquoise, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(3) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.Turquoise, System.Drawing.Color.PaleGreen, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            bandBrushes(4) = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, intBMPX, intBMPY), System.Drawing.Color.PaleGreen, System.Drawing.Color.Green, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        End If

        gh.Clear(System.Drawing.Color.White)

        Dim intI As Integer
        For intI = 0 To bandBrushes.GetUpperBound(0)
            ' Bands land at y = 0, 100, 200, 300 and 400. Each brush is defined on the first
            ' 100-pixel rectangle and tiles vertically by default, so every band shows its full
            ' start-to-end gradient.
            gh.FillRectangle(bandBrushes(intI), New Rectangle(0, CInt(intPosition), intBMPX, intBMPY))
            bandBrushes(intI).Dispose()
            intPosition = intPosition + intBMPY
        Next
        gh.Dispose()
        intRGBSetup.OutputRange = New RangeF(CSng(BMP.Height * 0.05), CSng(BMP.Height * 0.95))
    End Sub

    ''' <summary>
    ''' Same lookup as RGBEscPictColor, returned as a packed ARGB integer.
    ''' </summary>
    Public Function RGBEscPictColorToInt(ByRef Valor As Single) As Integer
        Return RGBEscPictColor(Valor).ToArgb
    End Function

    Public Function RGBEscPictColor(ByRef Valor As Single) As System.Drawing.Color
        Dim intRGB As Double


        Try
            ' The translator turns the value into a fractional row; CInt then rounds it to the
            ' nearest pixel row.
            intRGB = intRGBSetup.Calc(Valor)
            If intRGB <= BMP.Height AndAlso intRGB >= 0 Then
                Return BMP.GetPixel(intOffsetY, CInt(intRGB))
            Else
                Return System.Drawing.Color.Black
            End If
        Catch ex As Exception
            Return System.Drawing.Color.Black
        End Try
    End Function

    ''' <summary>
    ''' Here IntOffset is used directly as the pixel column and not as a percentage, and the stored
    ''' OffsetY is ignored.
    ''' </summary>
    Public Function RGBEscPictColor(ByRef Valor As Single, ByVal IntOffset As Integer) As Integer
        Dim intRGB As Double
        Try

            If IntOffset <= 100 Then
                If IntOffset >= 0 Then
                    intRGB = intRGBSetup.Calc(Valor)
                    If intRGB <= BMP.Height AndAlso intRGB >= 0 Then
                        Return BMP.GetPixel(IntOffset, CInt(intRGB)).ToArgb
                    Else
                        Return System.Drawing.Color.Black.ToArgb
                    End If
                Else
                    ' For a negative offset, the row is pinned to the bottom of the output range
                    ' instead of coming from the value.
                    Return BMP.GetPixel(IntOffset, CInt(intRGBSetup.OutputRange.Min)).ToArgb
                End If
            Else
                ' For an offset above 100, the row is pinned to the top of the output range.
                Return BMP.GetPixel(IntOffset, CInt(intRGBSetup.OutputRange.Max)).ToArgb
            End If


        Catch ex As Exception
            Return System.Drawing.Color.Black.ToArgb
        End Try
    End Function

    ''' <summary>
    ''' Treats rgbColor as a packed 0xRRGGBB integer and recombines the adjusted channels into the
    ''' same layout. Porcentaje acts as a scale factor when highlighting and as a blend target
    ''' otherwise.
    ''' </summary>
    Public Function RGBGhost(ByRef rgbColor As Single, _
                     ByVal Porcentaje As Integer, _
                     ByVal blnHihLight As Boolean) As Integer

        Dim sngRGBB As Single
        Dim sngRGBG As Single
        Dim sngRGBR As Single

        ' Masks isolate each channel while it still sits in its packed position; the divisions
        ' below shift red and green down to 0–255.
        sngRGBR = CLng(rgbColor) And &HFF0000
        sngRGBG = CLng(rgbColor) And &HFF00
        sngRGBB = CLng(rgbColor) And &HFF


        ' Zero is treated as 100 so that a missing percentage does not darken every channel to
        ' zero.
        If Porcentaje = 0 Then
            Porcentaje = 100
        End If

        sngRGBG = sngRGBG / 256.0!
        sngRGBR = sngRGBR / 65536.0!


        ' With highlight on and Porcentaje 100, a channel of 0 becomes (0 + 255) * 100 / 200 =
        ' 127.5, half-way to white. Without highlight, 200 with Porcentaje 100 becomes (200 + 100)
        ' / 2 = 150.
        If blnHihLight Then
            sngRGBB = (sngRGBB + 255) * Porcentaje / 200
            sngRGBG = (sngRGBG + 255) * Porcentaje / 200
            sngRGBR = (sngRGBR + 255) * Porcentaje / 200
        Else
            sngRGBB = (sngRGBB + Porcentaje) / 2
            sngRGBG = (sngRGBG + Porcentaje) / 2
            sngRGBR = (sngRGBR + Porcentaje) / 2
        End If

        ' Int truncates red and green before they are shifted back up, so a fraction cannot spill
        ' into a lower channel. Blue is only rounded by CLng.
        sngRGBG = Int(sngRGBG) * 256.0!
        sngRGBR = Int(sngRGBR) * 65536.0!

        Return CInt(CLng(sngRGBR) Or CLng(sngRGBG) Or CLng(sngRGBB))

    End Function

    ''' <summary>
    ''' Sets both ranges, replacing the bitmap-derived output range that the loaders set.
    ''' </summary>
    Public Sub Reset(ByVal Max As Single, ByVal Min As Single, ByVal ScrMax As Single, ByVal ScrMin As Single)
        intRGBSetup.InputRange = New RangeF(Max, Min)
        intRGBSetup.OutputRange = New RangeF(ScrMax, ScrMin)
    End Sub

    ''' <summary>
    ''' Changes only the value range and keeps the current bitmap rows as the output range.
    ''' </summary>
    Public Sub Reset(ByVal Max As Single, ByVal Min As Single)
        intRGBSetup.InputRange = New RangeF(Max, Min)
    End Sub

    ''' <summary>
    ''' Max, Min, GetDY and Offset read back the translator's input range, as set through Reset.
    ''' </summary>
    Public ReadOnly Property Max() As Single
        Get
            Return intRGBSetup.InputRange.Max
        End Get
    End Property


    Public ReadOnly Property Min() As Single
        Get
            Return intRGBSetup.InputRange.Min
        End Get
    End Property

    Public ReadOnly Property GetDY() As Single
        Get
            Return intRGBSetup.InputRange.dx
        End Get
    End Property


    Public ReadOnly Property Offset() As Single
        Get
            Return intRGBSetup.InputRange.Center
        End Get
    End Property

    ''' <summary>
    ''' Replaces the row range directly; any later gradient or file load resets it to 5%–95% of the
    ''' bitmap height.
    ''' </summary>
    Public Sub ResetScreen(ByVal ScrMax As Integer, ByVal ScrMin As Integer)
        intRGBSetup.OutputRange = New RangeF(ScrMax, ScrMin)
    End Sub

    ''' <summary>
    ''' ScreenDY, ScreenMax, ScreenMin and ScreenOffset read back the output (bitmap row) range.
    ''' </summary>
    Public ReadOnly Property ScreenDY() As Single
        Get
            Return intRGBSetup.OutputRange.dx
        End Get
    End Property

    Public ReadOnly Property ScreenMax() As Single
        Get
            Return intRGBSetup.OutputRange.Max
        End Get
    End Property

    Public ReadOnly Property ScreenMin() As Single
        Get
            Return intRGBSetup.OutputRange.Min
        End Get
    End Property

    Public ReadOnly Property ScreenOffset() As Single
        Get
            Return intRGBSetup.OutputRange.Center
        End Get
    End Property

    Public Event DataChanged(ByVal sender As Object, ByVal e As IMidRange.ScaleEventArgs)

End Class
