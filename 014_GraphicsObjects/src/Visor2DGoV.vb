' Abstract base for a 2D visor that holds a list of graphs, a selected graph and a 2D colour
' palette, and repaints its drawing surface when these change. Initialize configures the engine,
' creates the palette and the empty graph list, then applies the pastel colour scheme.
' SetDefaultColors, the ArrayColor setter and the GraphColorMode setter all end the same way: they
' recolour the sub-objects, clear the surface, reset wasRedrawed and call Refresh. Subclasses
' supply the Add overloads that bring outputs in, the preview images, the axis ranges and
' SetSubObjectColor.
Imports CYSANEX.Math
Imports MidRange
Public MustInherit Class Visor2DGoV : Inherits VisorBase : Implements IVisorWithGoV

    ''' <summary>
    ''' Passed to the two-argument Add overload; its meaning is defined by the subclass that
    ''' implements Add.
    ''' </summary>
    Public Enum GovCreation
        [New]
        Replace
    End Enum
    ''' <summary>
    ''' Shared colour table, indexed by BV2DColors, that Clear paints from and SetDefaultColors
    ''' fills.
    ''' </summary>
    Protected BVArrayColor As BVSystemColors
    Protected intVisible As Boolean
    Protected intIsSimetrical As Boolean
    Protected intGraphColorMode As GraphColorMode
    Protected intZoomPreviousRect As RectangleF
    Protected intZoomInitialRect As RectangleF
    ''' <summary>
    ''' Every graph added to the visor; ArrGraphs exposes it only as a copied array.
    ''' </summary>
    Protected intArrGoV As List(Of GraphOfVisorBase)
    ''' <summary>
    ''' Declared WithEvents so subclasses can handle events raised by the selected graph with
    ''' Handles clauses.
    ''' </summary>
    Protected WithEvents intCurrentGoV As IGraphOfVisor

    Public MustOverride Sub Add(ByVal O As MidRange.IOutput, ByVal Creation As GovCreation)

    '***************************************************************
    'this method is the main doorway to this class
    '***************************************************************
    Public MustOverride Sub Add(ByVal O As MidRange.IOutput)
    Public MustOverride Sub Add(ByVal O As MidRange.IOutput, ByVal GraphId As Integer)
    Public MustOverride Overloads Function GetPreviewImage(ByVal GoV As GraphOfVisorBase) As Image Implements IVisorWithGoV.GetPreviewImage
    Public MustOverride Overloads Function GetPreviewImage(ByVal GoV As GraphOfVisorBase, ByVal size As System.Drawing.Size) As Image Implements IVisorWithGoV.GetPreviewImage

    Public MustOverride Property YRange() As RangeF
    Public MustOverride Property XRange() As RangeF

    Public Sub New()

    End Sub
    Public Sub New(ByVal RenderCtl As Control)
        MyBase.New(RenderCtl)
    End Sub
    ''' <summary>
    ''' EngineState and intResizeManaged are set before MyBase.Initialize runs, so the base
    ''' initialization already sees them.
    ''' </summary>
    Protected Overrides Sub Initialize()
        EngineState = EEngineState.Engine_Visor_Coordinates
        intResizeManaged = EResizeManaged.Control
        MyBase.Initialize()
        intIsSimetrical = False
        intVisible = True
        intBriefDesc = "Visor of Functions"
        intDescription = "this Visor can show several Graphs"
        intName = "Visor"
        ' The palette and graph list must exist before SetDefaultColors, because that method
        ' writes into BVArrayColor and calls SetSubObjectColor and Clear.
        BVArrayColor = New BVSystemColors(BVSisColorType._2DColors)
        intArrGoV = New List(Of GraphOfVisorBase)
        intGraphColorMode = MidRange.GraphColorMode.PastelColor
        SetDefaultColors()
        intCurrentGoV = Nothing
        wasResized = False
    End Sub
    Protected MustOverride Sub SetSubObjectColor()
#Region "Propertyes"

    <System.ComponentModel.Browsable(False)> _
    Public Overridable Property SelectedGraph() As IGraphOfVisor
        Get
            ' The setter stores any value as is; it is not checked against the graphs in
            ' intArrGoV.
            Return intCurrentGoV
        End Get
        Set(ByVal Value As IGraphOfVisor)
            intCurrentGoV = Value
        End Set
    End Property
    <System.ComponentModel.Category("Behavior")> _
   <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Visible() As Boolean
        Get
            Return intVisible
        End Get
        Set(ByVal Value As Boolean)

            ' Assigning the current value returns at once, so no needless repaint happens.
            If intVisible = Value Then Exit Property
            intVisible = Value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Get the graphs in this visor
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ArrGraphs() As GraphOfVisorBase()
        Get
            ' List.ToArray returns a new array, so changing the returned array does not add or
            ' remove graphs.
            Return intArrGoV.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Get or set the 2D Colors Array for this visor
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)> _
    Public Property ArrayColor() As BVSystemColors
        Get
            Return BVArrayColor
        End Get
        Set(ByVal value As BVSystemColors)
            ' A new palette replaces the whole table, then the same recolour, clear and refresh
            ' sequence as SetDefaultColors runs.
            BVArrayColor = value
            SetSubObjectColor()
            Clear()
            wasRedrawed = False
            Refresh()
        End Set
    End Property

    <System.ComponentModel.Category("Appearance")> _
    Public Overridable Property GraphColorMode() As GraphColorMode
        Get
            Return intGraphColorMode
        End Get
        Set(ByVal value As GraphColorMode)
            ' SetDefaultColors overwrites the scheme entries, so custom palette colours are lost
            ' whenever this property is set.
            intGraphColorMode = value
            SetDefaultColors()
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Paints the empty frame onto any Graphics: the whole screen rectangle in IntegralColor, then
    ''' the data rectangle in BackColor, then a gridColor outline around it.
    ''' </summary>
    Protected Overloads Sub Clear(ByVal sender As Object, ByVal p As PaintEventArgs)
        Dim b As New SolidBrush(BVArrayColor.SisColor(BV2DColors.IntegralColor))
        p.Graphics.FillRectangle(b, intBorders.ScreenRectangle)
        b.Color = BVArrayColor.SisColor(BV2DColors.BackColor)
        ' Must follow the first fill; reversing the order would cover the data area with
        ' IntegralColor.
        p.Graphics.FillRectangle(b, intBorders.DataRectangle)

        Dim pen As New Pen(BVArrayColor.SisColor(BV2DColors.gridColor))
        p.Graphics.DrawRectangle(pen, intBorders.DataRectangle)
        b.Dispose()
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' Works on the visor's own intGraph surface by wrapping it in a PaintEventArgs, so the same
    ''' painting code serves both paint events and direct redraws.
    ''' </summary>
    Public Overloads Sub Clear()
        intGraph.Clear(BVArrayColor.SisColor(BV2DColors.IntegralColor))
        Clear(Me, New PaintEventArgs(intGraph, intBorders.ScreenRectangle))
    End Sub
    ''' <summary>
    ''' Fills the palette for the three known colour modes; for any other mode the entries are left
    ''' as they were, but the recolour, clear and refresh steps still run.
    ''' </summary>
    Protected Overridable Sub SetDefaultColors()
        If intGraphColorMode = MidRange.GraphColorMode.MonochromeDark Then
            BVArrayColor.SisColor(BV2DColors.BackColor) = Drawing.Color.Black
            BVArrayColor.SisColor(BV2DColors.IntegralColor) = Drawing.Color.Black
            BVArrayColor.SisColor(BV2DColors.gridColor) = Drawing.Color.Gray
            BVArrayColor.SisColor(BV2DColors.NormalColor) = Drawing.Color.Gold


            BVArrayColor.SisColor(BV2DColors.Text) = Drawing.Color.White
            BVArrayColor.SisColor(BV2DColors.splitTextColor) = Drawing.Color.LightGray
            BVArrayColor.SisColor(BV2DColors.Color1) = Drawing.Color.Orange
            BVArrayColor.SisColor(BV2DColors.Color2) = Drawing.Color.Gold
            BVArrayColor.SisColor(BV2DColors.Color3) = Drawing.Color.Yellow
            BVArrayColor.SisColor(BV2DColors.Color4) = Drawing.Color.Pink
            BVArrayColor.SisColor(BV2DColors.Color5) = Drawing.Color.GreenYellow
            BVArrayColor.SisColor(BV2DColors.Color6) = Drawing.Color.Turquoise
            BVArrayColor.SisColor(BV2DColors.Color7) = Drawing.Color.Brown
            BVArrayColor.SisColor(BV2DColors.Color8) = Drawing.Color.Indigo
            BVArrayColor.SisColor(BV2DColors.Color9) = Drawing.Color.LightBlue
            BVArrayColor.SisColor(BV2DColors.Color10) = Drawing.Color.Honeydew
            BVArrayColor.SisColor(BV2DColors.Color11) = Drawing.Color.SeaShell
            BVArrayColor.SisColor(BV2DColors.Color12) = Drawing.Color.SpringGreen


        ElseIf intGraphColorMode = MidRange.GraphColorMode.MonochromeClear Then
            BVArrayColor.SisColor(BV2DColors.BackColor) = Drawing.Color.White
            BVArrayColor.SisColor(BV2DColors.IntegralColor) = Drawing.Color.White
            BVArrayColor.SisColor(BV2DColors.gridColor) = Drawing.Color.Gray
            BVArrayColor.SisColor(BV2DColors.NormalColor) = Drawing.Color.Blue
            BVArrayColor.SisColor(BV2DColors.Text) = Drawing.Color.Black
            BVArrayColor.SisColor(BV2DColors.splitTextColor) = Drawing.Color.Gray
            BVArrayColor.SisColor(BV2DColors.Color1) = Drawing.Color.Red
            BVArrayColor.SisColor(BV2DColors.Color2) = Drawing.Color.DarkGreen
            BVArrayColor.SisColor(BV2DColors.Color3) = Drawing.Color.DarkBlue
            BVArrayColor.SisColor(BV2DColors.Color4) = Drawing.Color.Brown
            BVArrayColor.SisColor(BV2DColors.Color5) = Drawing.Color.Goldenrod
            BVArrayColor.SisColor(BV2DColors.Color6) = Drawing.Color.Turquoise
            BVArrayColor.SisColor(BV2DColors.Color7) = Drawing.Color.Brown
            BVArrayColor.SisColor(BV2DColors.Color8) = Drawing.Color.Indigo
            BVArrayColor.SisColor(BV2DColors.Color9) = Drawing.Color.Violet
            BVArrayColor.SisColor(BV2DColors.Color10) = Drawing.Color.Lavender
            BVArrayColor.SisColor(BV2DColors.Color11) = Drawing.Color.CadetBlue
            BVArrayColor.SisColor(BV2DColors.Color12) = Drawing.Color.SteelBlue
        ElseIf intGraphColorMode = MidRange.GraphColorMode.PastelColor Then
            BVArrayColor.SisColor(BV2DColors.BackColor) = Drawing.Color.White
            BVArrayColor.SisColor(BV2DColors.IntegralColor) = Drawing.Color.LightYellow
            BVArrayColor.SisColor(BV2DColors.gridColor) = Drawing.Color.Gray
            BVArrayColor.SisColor(BV2DColors.NormalColor) = Drawing.Color.Blue
            BVArrayColor.SisColor(BV2DColors.Text) = Drawing.Color.Black
            BVArrayColor.SisColor(BV2DColors.splitTextColor) = Drawing.Color.Gray
            BVArrayColor.SisColor(BV2DColors.Color1) = Drawing.Color.Red
            BVArrayColor.SisColor(BV2DColors.Color2) = Drawing.Color.Green
            BVArrayColor.SisColor(BV2DColors.Color3) = Drawing.Color.Blue
            BVArrayColor.SisColor(BV2DColors.Color4) = Drawing.Color.Brown
            BVArrayColor.SisColor(BV2DColors.Color5) = Drawing.Color.CadetBlue
            BVArrayColor.SisColor(BV2DColors.Color6) = Drawing.Color.Turquoise
            BVArrayColor.SisColor(BV2DColors.Color7) = Drawing.Color.Brown
            BVArrayColor.SisColor(BV2DColors.Color8) = Drawing.Color.Indigo
            BVArrayColor.SisColor(BV2DColors.Color9) = Drawing.Color.Violet
            BVArrayColor.SisColor(BV2DColors.Color10) = Drawing.Color.IndianRed
            BVArrayColor.SisColor(BV2DColors.Color11) = Drawing.Color.Yellow
            BVArrayColor.SisColor(BV2DColors.Color12) = Drawing.Color.Wheat
        End If
        ' Runs after every branch so sub-objects pick up the new colours before the surface is
        ' cleared and repainted.
        SetSubObjectColor()
        Clear()
        wasRedrawed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Puts the image returned by the parameterless GetPreviewImage on the clipboard.
    ''' </summary>
    Public Overrides Sub CopyToClippboard()
        Clipboard.SetDataObject(Me.GetPreviewImage)
    End Sub
End Class
