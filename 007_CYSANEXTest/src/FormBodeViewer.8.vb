Imports System.Drawing
Imports System.Xml.Serialization
Imports System.IO
Imports CYSANEX.TopLevel.Parsing
Imports CYSANEX.Math
Imports CYSANEX.Controls
Imports CYSANEX.GraphOfVisor
Imports GraphicsUtilities
Imports garviTor

Partial Public Class FormBodeViewer
    Inherits System.Windows.Forms.Form

#Region " Class Members "

#End Region

#Region " Form Elements Control "

    ''' <summary>
    ''' Keeps the function word list in step with the parameter collection. Add passes the whole
    ''' object, but Remove goes by Name, so a removed entry is found only if its name has not
    ''' changed since it was added. Other operations are ignored.
    ''' </summary>
    Private Sub OnParamChanged(ByVal sender As Object, ByVal e As CollectionChangedEventArgs)
        If e.Operation = CollectionChangedEventArgs.OperationTypes.Add Then
            cbItmMathFn.Add(CType(e.ObjectChanged, INameable))
        ElseIf e.Operation = CollectionChangedEventArgs.OperationTypes.Remove Then
            cbItmMathFn.Remove(CType(e.ObjectChanged, INameable).Name)
        End If
    End Sub

#Region " Logger "

    Private Sub btnClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearLog.Click
        TextBoxLog.Text = ""
    End Sub

    Private Sub ToolStripMenuItemListAvailableFunctions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemListAvailableFunctions.Click
        Dim buifc As BuitlInFunctionContainer
        ' Writes one log line per built-in function as "name - description", then brings the info
        ' tab forward so the list is visible.
        For Each buifc In Parser.BuiltInFunctions
            Log(buifc.FunctionName + " - " + buifc.FunctionDescription)
        Next
        TabPageInfo.Select()
    End Sub

#End Region

#Region " Menu: File "

    Private Sub ToolStripMenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemSave.Click

    End Sub

    ''' <summary>
    ''' Every function key in htblfnGoV is written, one XML document after another, to the same
    ''' stream.
    ''' </summary>
    Private Sub saveXml()
        If File.Exists("D:\test.xml") Then
            File.Delete("D:\test.xml")
        End If
        Dim sw As New StreamWriter("D:\test.xml")
        Dim xs As XmlSerializer
        Dim f As FunctionBase

        For Each f In htblfnGoV.Keys
            ' The serializer is built from the runtime type of each key, so derived function types
            ' write their own members. A serializer for FunctionBase would reject subtypes it was
            ' not told about.
            xs = New XmlSerializer(f.GetType)
            xs.Serialize(sw, f)
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' With no descriptor selected, this breaks into the debugger and returns without opening the
    ''' editor.
    ''' </summary>
    Private Sub ToolStripButtonShowExpresionEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonShowExpresionEditor.Click
        If FnProp Is Nothing Then System.Diagnostics.Debugger.Break() : Exit Sub

        FormPropertyEditorUI.Editor.Value = FnProp.Expresion
        ' The handler is attached before ShowDialog because ShowDialog blocks until the editor
        ' closes. Hiding the editor is what writes the value back.
        AddHandler FormPropertyEditorUI.Editor.VisibleChanged, AddressOf OnFormExpresionHide
        FormPropertyEditorUI.Editor.ShowDialog() 'Here the excecution of Form flow stops
    End Sub
    ''' <summary>
    ''' VisibleChanged fires on both show and hide, so only the hide is acted on. The handler then
    ''' detaches itself, so it is not attached again each time the editor opens. A cancelled edit
    ''' leaves the expression unchanged.
    ''' </summary>
    Public Sub OnFormExpresionHide(ByVal sender As Object, ByVal e As EventArgs)
        If FormPropertyEditorUI.Editor.Visible Then
            Exit Sub
        End If
        RemoveHandler FormPropertyEditorUI.Editor.VisibleChanged, AddressOf OnFormExpresionHide
        If FnProp Is Nothing Then System.Diagnostics.Debugger.Break() : Exit Sub
        If Not FormPropertyEditorUI.Editor.IsCanceled Then
            FnProp.Expresion = FormPropertyEditorUI.Editor.Value
        End If
    End Sub

    Private Sub ToolStripMenuItemOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOpen.Click

    End Sub

    Private Sub ToolStripButtonAutoRefresh2D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonAutoRefresh2D.Click

    End Sub

#End Region

#Region " Menu: Toolbars "

    ''' <summary>
    ''' One handler serves all five toolbar menu items. The sender is compared by reference, and the
    ''' item's Checked state becomes the matching toolbar's Visible value.
    ''' </summary>
    Private Sub ShowToolbarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemZoomToolbar.Click, ToolStripMenuItemRootFinderToolBar.Click, ToolStripMenuItemCursorToolBar.Click, ToolStripMenuItemFFTToolBar.Click, ParametricToolbarToolStripMenuItem.Click
        Dim mnuItm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        If sender Is ToolStripMenuItemCursorToolBar Then
            CursorToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemFFTToolBar Then
            FFTToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ParametricToolbarToolStripMenuItem Then
            ParamToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemZoomToolbar Then
            ZoomToolBar.Visible = mnuItm.Checked
        ElseIf sender Is ToolStripMenuItemRootFinderToolBar Then
            FRToolBar.Visible = mnuItm.Checked
        End If
    End Sub

#End Region

#End Region

#Region " Form Activation "

    Public Enum DemoLoaded
        Linear = 0
        Bode = 1
    End Enum

    Private Delegate Sub simpleDelegate()

#End Region

#Region " Full Screen "

    ''' <summary>
    ''' The size is a multiplier on the primary screen's working area. With a 1920x1040 area, 1
    ''' gives 1920x1040 and 2 gives 3840x2080.
    ''' </summary>
    Public Sub FullScreen(ByVal size As Integer)
        'Cambiar Tipo a Windows para visualizar en pantalla completa
        intFormFullScreen.HideEnable = True

        ' A Windows Forms control has only one parent, so adding FullD3DControl1 here takes it out
        ' of its current container.
        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen(New Size(Screen.PrimaryScreen.WorkingArea.Width * size, Screen.PrimaryScreen.WorkingArea.Height * size))
    End Sub

    ''' <summary>
    ''' Same as the Integer overload, but the full-screen size is given directly.
    ''' </summary>
    Public Sub FullScreen(ByVal size As Size)
        'Cambiar Tipo a Windows para visualizar en pantalla completa
        intFormFullScreen.HideEnable = True

        intFormFullScreen.Controls.Add(FullD3DControl1)
        intFormFullScreen.ShowFullScreen(size)
    End Sub
#End Region

End Class
