' Provides one shared log writer and the support types for an options screen. Every UtilityBase
' subclass logs through a single LogUtility created in the shared constructor. LogUtility adds the
' sender and level columns, then either writes the line or, for Information entries, holds it in a
' small buffer. Held lines are written first when a higher-level entry arrives or on Dispose.
' OptionsManager ties a TreeView to a PropertyGrid: each node added through Add maps to an object,
' and clicking the node shows that object in the grid. The two UITypeEditor classes let a grid
' property pick a string from a drop-down list, such as the installed printer names.
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic


Public Class UtilityBase

    ''' <summary>
    ''' One LogUtility shared by every UtilityBase-derived instance, so all of them append to the
    ''' same UtilitiesLog.txt.
    ''' </summary>
    Protected Shared LogUtil As LogUtility
    Shared Sub New()


        If LogUtil Is Nothing Then
            Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim lc As String = ass.CodeBase.Substring("file:///".Length)
            lc = IO.Path.GetDirectoryName(lc)
            LogUtil = New LogUtility(System.IO.Path.Combine(lc, "UtilitiesLog.txt"))
        End If

    End Sub


    ''' <summary>
    ''' Logs an exception under this object's ToString() as sender; LogUtility writes it at the
    ''' Excepcion level, which is never held in the buffer.
    ''' </summary>
    Public Overridable Sub Log(ByVal Message As String, ByVal ex As Exception)
        LogUtil.Log(Me.ToString(), Message, ex)
    End Sub

    ''' <summary>
    ''' The protected overloads pass the object itself; LogUtility calls ToString on it when
    ''' building the sender column.
    ''' </summary>
    Protected Overridable Sub Log(ByVal Messages() As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Me, Messages, Level)
    End Sub
    Protected Overridable Sub Log(ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Me, Message, Level)
    End Sub
    ''' <summary>
    ''' Shared overloads for callers outside the hierarchy; Sender must not be Nothing, since
    ''' ToString is called on it here.
    ''' </summary>
    Public Shared Sub Log(ByVal Sender As Object, ByVal Message As String, ByVal ex As Exception)
        LogUtil.Log(Sender.ToString(), Message, ex)
    End Sub
    Public Shared Sub Log(ByVal Sender As Object, ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Sender.ToString(), Message, Level)
    End Sub
    Public Shared Sub Log(ByVal Sender As String, ByVal Message As String, ByVal Level As LogUtility.PriorityLevel)
        LogUtil.Log(Sender, Message, Level)
    End Sub
End Class


''' <summary>
''' Base for one entry of the options tree: Text becomes the node text in OptionsManager.Add, and
''' Browsable(False) keeps these members out of the PropertyGrid, so only a subclass's own
''' properties show.
''' </summary>
Public Class OptionBase
    Inherits UtilityBase

    Protected intImageKey As String
    Protected intSelectedImageKey As String
    Protected intText As String
    Protected intDelegate As System.Delegate

    <System.ComponentModel.Browsable(False)> Public Property Text() As String
        Get
            Return intText
        End Get
        Set(ByVal value As String)
            intText = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property SelectedImageKey() As String
        Get
            Return intSelectedImageKey
        End Get
        Set(ByVal value As String)
            intSelectedImageKey = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property ImageKey() As String
        Get
            Return intImageKey
        End Get
        Set(ByVal value As String)
            intImageKey = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property FunctionDelegate() As System.Delegate
        Get
            Return intDelegate
        End Get
        Set(ByVal value As System.Delegate)
            intDelegate = value
        End Set
    End Property
    ''' <summary>
    ''' Empty overridable hook; a subclass that keeps settings can override it.
    ''' </summary>
    Public Overridable Sub ResetConfiguration()
    End Sub

End Class
Public Class OptionsManager

    ''' <summary>
    ''' Maps each node created by Add to the object shown in the grid when that node is clicked.
    ''' </summary>
    Private htbl As Dictionary(Of TreeNode, Object)
    Private PropertyGrid1 As PropertyGrid
    Private ImageList1 As ImageList
    Private WithEvents TreeViewElements As TreeView

#Region " Propiedades "

    Public Property SelectedObject() As Object
        Get
            Return PropertyGrid1.SelectedObject
        End Get
        Set(ByVal value As Object)
            PropertyGrid1.SelectedObject = value
        End Set
    End Property

#End Region

#Region " Constructores "

    Public Sub New(ByVal TreeViewOptions As TreeView, ByVal PropertyGridDetails As PropertyGrid)
        Me.PropertyGrid1 = PropertyGridDetails
        Me.TreeViewElements = TreeViewOptions
        Me.htbl = New Dictionary(Of TreeNode, Object)
        Me.ImageList1 = New ImageList
        ' The manager owns this ImageList and assigns it to the tree, so the image keys passed to
        ' Nodes.Add resolve against the images added in Add.
        Me.TreeViewElements.ImageList = Me.ImageList1
    End Sub

#End Region

#Region " Métodos "

    Public Sub Add(ByVal opt As OptionBase)
        ' Registers the option under its own Text, with no images.
        Me.Add(opt, opt.Text)
    End Sub
    Public Sub Add(ByVal Itm As Object, ByVal Text As String, Optional ByVal Img As System.Drawing.Image = Nothing, Optional ByVal SelectedImage As System.Drawing.Image = Nothing)
        Dim tn As TreeNode
        Dim ImgKey As String
        ' A Nothing item adds no node at all.
        If Not Itm Is Nothing Then
            ImgKey = ""
            If Not Img Is Nothing Then
                ' The normal image is keyed by the node text itself.
                ImageList1.Images.Add(Text, Img)
                If Not SelectedImage Is Nothing Then
                    ' The key appends the list count after the normal image was added, e.g. Text
                    ' "Print" with an empty list gives "PrintSelected1"; with no selected image,
                    ' ImgKey stays empty.
                    ImgKey = Text & "Selected" & Me.ImageList1.Images.Count
                    Me.ImageList1.Images.Add(ImgKey, SelectedImage)
                End If

                ' Add a node to the root of the TreeView.
                tn = Me.TreeViewElements.Nodes.Add(Text, Text, Text, ImgKey)
            Else
                ' Without Img the node gets only key and text, and any SelectedImage is ignored.
                tn = Me.TreeViewElements.Nodes.Add(Text, Text)

            End If
            ' Each call creates a new TreeNode, so the dictionary key never repeats even when two
            ' items share the same Text.
            Me.htbl.Add(tn, Itm)
        End If
    End Sub

#End Region

#Region " Eventos "

    Private Sub TreeViewElements_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeViewElements.NodeMouseClick
        If e.Node Is Nothing Then Exit Sub
        ' Only nodes created by Add have an entry; Item raises KeyNotFoundException for any other
        ' node in the tree.
        PropertyGrid1.SelectedObject = Me.htbl.Item(e.Node)
    End Sub

#End Region

End Class
''' <summary>
''' Drop-down editor that lists the printers installed on this machine.
''' </summary>
Public Class PrintersNamesToComboUIEditor
    Inherits ArrayStringToComboUIEditor

    Public Sub New()
        ' Sizes the array to the printer count; with no printers the bounds 0 To -1 give an empty
        ' array and an empty list.
        ReDim arr(0 To PrinterSettings.InstalledPrinters.Count - 1)
        Dim itm As String
        Dim cont As Integer
        For Each itm In PrinterSettings.InstalledPrinters
            arr(cont) = itm
            cont += 1
        Next
    End Sub
End Class
''' <summary>
''' Drops down the strings of arr in the property grid and returns the one picked.
''' </summary>
Public Class ArrayStringToComboUIEditor
    Inherits System.Drawing.Design.UITypeEditor

    ''' <summary>
    ''' Strings offered in the drop-down; a derived class must fill it before EditValue, since it is
    ''' handed straight to AddRange.
    ''' </summary>
    Protected arr() As String
    Private WithEvents lst As ListBox
    Private edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' The service exists only when the grid hosts the edit; without it the value is returned
        ' unchanged.
        edSvc = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If edSvc Is Nothing Then Return value
        lst = New ListBox
        lst.Items.AddRange(arr)
        ' Preselects the current value when it matches one of the strings.
        lst.SelectedItem = value
        ' Blocks until the drop-down closes, either through the click handler below or when the
        ' grid dismisses it.
        edSvc.DropDownControl(lst)
        ' Closing without a selection keeps the original value.
        If lst.SelectedItem Is Nothing Then Return value
        Return lst.SelectedItem
    End Function

    ''' <summary>
    ''' Closing on click lets a single click both select and commit the item, returning control to
    ''' EditValue.
    ''' </summary>
    Private Sub lst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lst.Click
        edSvc.CloseDropDown()
    End Sub
End Class

''' <summary>
''' The messages of a report, written by LogUtility as one entry.
''' </summary>
<CLSCompliant(True)> _
Public Class InfoParamReport
    Inherits List(Of String)
End Class
#Region " Clase Log "

<CLSCompliant(True)> _
Public Class LogUtility
    Implements IDisposable

    ''' <summary>
    ''' Only Information entries are held back by CheckBuffer; every other level flushes the buffer
    ''' and is written at once.
    ''' </summary>
    Public Enum PriorityLevel
        Information
        Debug
        Warning
        [Error]
        Excepcion
    End Enum


#Region " Atributos "

    Protected intLogFileName As String = ""
    Protected Writer As StreamWriter
    Protected Buffer As List(Of String)
    ''' <summary>
    ''' Buffer holds up to this many Information lines, or one more once it is full (see
    ''' CheckBuffer).
    ''' </summary>
    Protected intBufferLenght As Integer = 10
    Protected intUseBuffer As Boolean = True
    ''' <summary>
    ''' Column widths of a written line: date 25, sender 30, level 12, message 40; the first three
    ''' sum to 67, the offset passed to Wrapt for the message column.
    ''' </summary>
    Protected intDateLenght As Integer = 25
    Protected intSenderLenght As Integer = 30
    Protected intLevelLenght As Integer = 12
    Protected intMessageLenght As Integer = 40
    Protected intFindText As String = ""
    Protected intFindLevel As PriorityLevel
    Protected intFindEnable As Boolean
    ''' <summary>
    ''' Shared across every instance in the process, as is intFindGlobal.
    ''' </summary>
    Protected Shared intFindSharedText As String = ""
    Protected Shared intFindGlobal As Boolean = True

#End Region

#Region " Constructor "

    Public Sub New()
        ' With no file name this only creates the buffer; Log then returns False until LogFileName
        ' is set.
        Me.InitializeWriter()
    End Sub
    Public Sub New(ByVal LogFileName As String)
        ' Setting the property opens the file at once.
        Me.LogFileName = LogFileName
    End Sub

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Shared: setting it on one instance switches every instance between the shared and the
    ''' per-instance find text.
    ''' </summary>
    Public Property FindGlobal() As Boolean
        Get
            Return intFindGlobal
        End Get
        Set(ByVal value As Boolean)
            intFindGlobal = value
        End Set
    End Property
    ''' <summary>
    ''' Habilita, la captura de un mensaje con determinado contenido para ser liberado el proceso en el depurador.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FindEnable() As Boolean
        Get
            Return Me.intFindEnable
        End Get
        Set(ByVal value As Boolean)
            Me.intFindEnable = value
        End Set
    End Property
    ''' <summary>
    ''' Texto que se buscará en el contenido de los mensajes para liberar el proceso del depurador.
    ''' En el caso que la propiedad FindGlobal, esté en verdadero, el texto se comparte entre todas las instancias que utilicen esta DLL.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FindText() As String
        Get
            ' The field read depends on FindGlobal at the time of the call, so text set before
            ' FindGlobal changes is no longer seen.
            If intFindGlobal Then
                Return intFindSharedText
            Else
                Return Me.intFindText
            End If
        End Get
        Set(ByVal value As String)
            If intFindGlobal Then
                intFindSharedText = value
            Else
                Me.intFindText = value
            End If
        End Set
    End Property
    Public Property FindLevel() As PriorityLevel
        Get
            Return intFindLevel
        End Get
        Set(ByVal value As PriorityLevel)
            intFindLevel = value
        End Set
    End Property
    Public Property BufferLenght() As Integer
        Get
            Return Me.intBufferLenght
        End Get
        Set(ByVal value As Integer)
            Me.intBufferLenght = value
        End Set
    End Property
    Public Property UseBuffer() As Boolean
        Get
            Return Me.intUseBuffer
        End Get
        Set(ByVal value As Boolean)
            Me.intUseBuffer = value
        End Set
    End Property
    Public Property LogFileName() As String
        Get
            Return Me.intLogFileName
        End Get
        Set(ByVal value As String)
            Me.intLogFileName = value
            ' Reopens the writer on the new file; this also discards any buffered Information
            ' lines.
            Me.InitializeWriter()
        End Set
    End Property

#End Region

#Region " Métodos "

    ''' <summary>
    ''' Lowest-level write: the other overloads end here, and it adds only the timestamp column in
    ''' front of text that is already formatted.
    ''' </summary>
    Public Function Log(ByVal Message As String) As Boolean
        Dim ex As Exception
        If Me.intFindEnable Then
            ' Breaks into an attached debugger when the message contains the find text, to stop on
            ' a chosen log entry.
            If Message.Contains(Me.FindText) Then
                System.Diagnostics.Debugger.Break()
            End If
        End If
        ' Opens the file on first use; False means nothing was written.
        If Me.Writer Is Nothing Then
            If Not Me.InitializeWriter() Then
                Return False
            End If
        End If
        Try
            Me.Writer.WriteLine(StringUtils.FillRight(Now.ToString, " ", Me.intDateLenght, False, "...") & Message)
            Return True
        Catch ex
            ' A failed write reopens the file and retries once; if reopening fails, the function
            ' falls through and returns False.
            If Me.InitializeWriter Then
                Me.Writer.WriteLine(StringUtils.FillRight(Now.ToString, " ", Me.intDateLenght, False, "...") & Message)
                Return True
            End If
        End Try
    End Function
    ''' <summary>
    ''' Registra este mensaje aunque la función de Logs esté desactivada.
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="Message"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Public Function Log(ByVal Sender As Object, ByVal Message As String, ByVal ex As Exception) As Boolean
        Return Me.Log(Sender.ToString, Message, ex)
    End Function
    ''' <summary>
    ''' Registra este mensaje aunque la función de Logs esté desactivada.
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="Message"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Public Function Log(ByVal Sender As String, ByVal Message As String, ByVal ex As Exception) As Boolean
        Dim MessageEx As String
        Dim stk As String = StringUtils.RemoveNewLines(ex.StackTrace, " ")
        MessageEx = StringUtils.RemoveNewLines(ex.Message, " ")
        ' The sender becomes e.g. "MyForm - Button1_Click", and the caller's message, the
        ' exception message and the stack trace each become one wrapped part of a single Excepcion
        ' entry.
        Return Me.Log(CObj(Sender & " - " & ex.TargetSite.Name), New String() {Message, MessageEx, stk}, PriorityLevel.Excepcion)
    End Function
    Public Function Log(ByVal Sender As Object, ByVal ErrorInfo As InfoParamReport, ByVal Priority As PriorityLevel) As Boolean
        Return Me.Log(Sender, ErrorInfo.ToArray, Priority)
    End Function
    Public Function Log(ByVal Sender As Object, ByVal Messages() As String, ByVal Priority As PriorityLevel) As Boolean
        Dim msg As String = ""
        Dim idx As Integer
        Dim tString As String
        Dim ex As Exception
        Try
            ' Newlines are replaced in the caller's own array, so the array passed in is changed.
            For idx = 0 To Messages.Length - 1
                Messages(idx) = StringUtils.RemoveNewLines(Messages(idx), " ")
            Next
            ' Builds the sender and level columns; the level name is fitted to 10 characters
            ' inside its 12-character column.
            msg = StringUtils.FillRight(Sender.ToString, Me.intSenderLenght, False, "...") & StringUtils.FillRight(StringUtils.Adjust(System.Enum.GetName(GetType(PriorityLevel), Priority), intLevelLenght - 2, True), Me.intLevelLenght, False, "...")
            For Each tString In Messages
                msg &= StringUtils.Wrapt(tString, intMessageLenght, Me.intDateLenght + Me.intSenderLenght + Me.intLevelLenght)
            Next
            ' True means the entry was buffered as Information and nothing has been written yet.
            If Me.CheckBuffer(msg, Priority) Then Return True
        Catch ex
            ' A formatting failure still logs whatever was built, tagged with this note.
            msg &= " Excepcion en el proceso de Logs."
        End Try
        Return Me.Log(msg)
    End Function
    Protected Function CheckBuffer(ByVal Message As String, ByVal Priority As PriorityLevel) As Boolean
        If Me.intUseBuffer Then
            If Priority = PriorityLevel.Information Then
                ' Trims from the front so the oldest lines go first; with BufferLenght 10 and 11
                ' lines held, idx runs 0 To 0, one line is removed, and the add brings the count
                ' back to 11.
                If Me.Buffer.Count >= Me.intBufferLenght Then
                    Dim idx As Integer
                    For idx = 0 To Me.Buffer.Count - 1 - Me.intBufferLenght
                        Me.Buffer.RemoveAt(0)
                    Next
                End If
                Me.Buffer.Add(Message)
                Return True
            Else
                ' A non-Information entry first writes the held lines so they come before it in
                ' the file, then the function returns False so the caller writes the entry; with
                ' UseBuffer off it also returns False.
                Me.FlushBuffer()
            End If
        End If
    End Function
    Public Function Log(ByVal Sender As Object, ByVal Message As String, ByVal Priority As PriorityLevel) As Boolean
        Dim ex As Exception
        Try
            ' The whole line is built before assignment, so if formatting throws, Message still
            ' holds the caller's raw text, and that text is written.
            Message = StringUtils.FillRight(Sender.ToString, Me.intSenderLenght, False, "...") & StringUtils.FillRight(StringUtils.Adjust(System.Enum.GetName(GetType(PriorityLevel), Priority), intLevelLenght - 2, True), Me.intLevelLenght, False, "...") & StringUtils.Wrapt(Message, Me.intMessageLenght, Me.intDateLenght + Me.intSenderLenght + Me.intLevelLenght)
            If Me.CheckBuffer(Message, Priority) Then Return True
        Catch ex
        End Try
        Return Me.Log(Message)
    End Function

    Protected Sub FlushBuffer()
        Dim tString As String
        ' Iterates a copy because Log can call InitializeWriter, which clears Buffer during the
        ' loop; a failed write stops the flush and skips the Clear.
        For Each tString In Me.Buffer.ToArray()
            If Not Me.Log(tString) Then Exit Sub
        Next
        Me.Buffer.Clear()
    End Sub
    Protected Function InitializeWriter() As Boolean
        Dim ex As Exception
        ' Every open, including the retry in Log and the one in Reset, discards the buffered
        ' Information lines.
        If Buffer Is Nothing Then Me.Buffer = New List(Of String)
        Me.Buffer.Clear()
        If Me.intLogFileName = "" OrElse Me.intLogFileName = vbNullString Then Return False
        Try
            ' Errors closing the old writer are ignored so the reopen still goes ahead.
            If Not Me.Writer Is Nothing Then
                Try
                    Me.Writer.Close()
                Catch
                End Try
            End If
            If File.Exists(Me.intLogFileName) Then
                ' An existing log is appended to, and FileShare.Read lets other processes read the
                ' file while it is open.
                Me.Writer = New StreamWriter(File.Open(Me.intLogFileName, FileMode.Append, FileAccess.Write, FileShare.Read))
            Else
                Me.Writer = File.CreateText(Me.intLogFileName)
            End If
            ' AutoFlush sends each line to the file as it is written, with no later Flush or Close
            ' needed.
            Me.Writer.AutoFlush = True
            Me.Writer.Flush()
            Return True
        Catch ex
            Return False
        End Try
    End Function
    Public Sub Reset()
        Try
            ' Closes and deletes the file so InitializeWriter below starts a new one; failures go
            ' to the Windows event log under the source "LogUtility" instead.
            Me.Writer.Close()
            File.Delete(Me.intLogFileName)
        Catch ex As Exception
            EventLog.WriteEntry("LogUtility", "Error al escribir mensaje de Log: " & ex.Message, EventLogEntryType.Information, 1, 2)
        End Try
        Me.InitializeWriter()
    End Sub
#End Region

#Region " IDisposable "

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' Held Information lines are written before the writer closes; otherwise they would be
            ' lost.
            Me.FlushBuffer()
            If Not Me.Writer Is Nothing Then Me.Writer.Close()

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

#End Region
