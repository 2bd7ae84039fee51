' Provides a modal text-editing dialog with a pop-up completion list. Word sources added through
' AddItem fill the list, and typing any character registered with AddKey or AddKeys opens it
' beside the caret. RunQuery records the caret in lastPos and places the list. Picking an entry
' with Enter, Space or a click sets DoInsert and moves focus back to the editor, and the list's
' Leave handler then splices the entry text in after the trigger character. OK copies the editor
' text into Value and Cancel leaves it unchanged; both end the dialog through StartClose.
Imports daltaTec
Imports garviTor
Imports System.Windows.Forms
Imports CYSANEX.controls

Public Class FormEditor
#Region "Behavior"

  Public Sub New()
    IntValue = ""
    ' Llamada necesaria para el Diseñador de Windows Forms.
    InitializeComponent()
    ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    IntWordItems = New List(Of WordItemBase)()
    ' Both lists must exist before AddItem, AddKey or the KeyPress handler run, since those use
    ' them without null checks.
    IntKeysItems = New List(Of Char)()

  End Sub

#Region "Properties"
  Protected IntValue As String
  Protected IntIsCanceled As Boolean

  ''' <summary>
  ''' Set by the list's selection handlers and read in lstv_Commands_Leave, which inserts the
  ''' selected entry only when this is True.
  ''' </summary>
  Protected DoInsert As Boolean
  Protected IntWordItems As Generic.List(Of WordItemBase)
  Protected IntKeysItems As Generic.List(Of Char)

  Public ReadOnly Property IsCanceled() As Boolean
    Get
      Return IntIsCanceled
    End Get
  End Property

  ''' <summary>
  ''' Linear search by Name that returns the first match, or Nothing when no source has that name.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal ItemName As String) As WordItemBase
    Get
      For i As Integer = 0 To IntWordItems.Count - 1
        If (IntWordItems(i).Name = ItemName) Then
          Return IntWordItems(i)
        End If
      Next
      Return Nothing
    End Get
  End Property

  Public Property Value() As String
    Get
      Return IntValue
    End Get
    Set(ByVal value As String)
      ' A Nothing assignment is ignored, so both the stored value and the editor text keep their
      ' previous contents.
      If (value Is Nothing) Then
        Return
      End If
      IntValue = value
      qcTextEditor.Text = value
    End Set
  End Property
#End Region

#Region "Methods"

  Public Sub AddItem(ByVal Itm As WordItemBase)
    IntWordItems.Add(Itm)
    ' The icon is stored under the source's Name, which is the image key given to each list entry
    ' below, so every entry from this source shows it.
    If (Itm.Icon IsNot Nothing) Then
      imageList1.Images.Add(Itm.Name, Itm.Icon.ToBitmap())
    End If
    ' Each name the source exposes becomes one entry, with its name as both the key and the text.
    For Each i As String In Itm.ItemNames
      Dim lvItem As ListViewItem = lstv_Commands.Items.Add(i, i, Itm.Name)
      If TypeOf (Itm.Item(i)) Is IDescribible Then
        lvItem.ToolTipText = CType(Itm.Item(i), IDescribible).BriefDescription
      End If
    Next
  End Sub

  Public Sub AddRange(ByVal ComboItems() As WordItemBase)
    For Each Itm As WordItemBase In ComboItems
      AddItem(Itm)
    Next
  End Sub

  Public Sub Reload()
    ' Rebuilds entries from every registered source in order; icons already in imageList1 are
    ' reused rather than added again.
    lstv_Commands.Clear()
    For Each Itm As WordItemBase In IntWordItems
      For Each i As String In Itm.ItemNames
        Dim lvItem As ListViewItem = lstv_Commands.Items.Add(i, i, Itm.Name)
        If TypeOf (Itm.Item(i)) Is IDescribible Then
          lvItem.ToolTipText = CType(Itm.Item(i), IDescribible).BriefDescription
        End If
      Next
    Next

  End Sub
  Public Sub AddKey(ByVal key As Char)
    IntKeysItems.Add(key)
  End Sub

  Public Sub AddKeys(ByVal keys() As Char)
    IntKeysItems.AddRange(keys)
  End Sub

#End Region

#Region "Events"

  ''' <summary>
  ''' Both buttons end the dialog and hide the form; callers read IsCanceled and Value. The
  ''' instance stays usable afterwards.
  ''' </summary>
  Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
    ' Only OK copies the editor text into Value; after Cancel, Value keeps what was last set or
    ' accepted.
    IntValue = qcTextEditor.Text
    IntIsCanceled = False
    StartClose()
  End Sub

  Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
    IntIsCanceled = True
    StartClose()
  End Sub

  Protected Sub StartClose()
    ' Ends ShowDialog; under Mono a Hide alone leaves the owner window disabled. The completion
    ' list is hidden too, so the next opening starts with the text in reach.
    lstv_Commands.Hide()
    Me.DialogResult = If(IntIsCanceled, DialogResult.Cancel, DialogResult.OK)
    Me.Hide()
  End Sub

  Private Sub ListViewCommands_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstv_Commands.KeyDown
    If (e.KeyCode = Keys.Tab) Then
      ' Tab pressed in the list is forwarded to the editor as a literal tab at its selection.
      qcTextEditor.SelectedText = vbTab
    End If
    ' Escape and Back dismiss without inserting, while Enter and Space confirm. Both paths move
    ' focus to the editor, which raises the list's Leave event, where the insertion is decided.
    If (e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Back) Then
      DoInsert = False
      lstv_Commands.Hide()
      qcTextEditor.Focus()
    End If
    If (e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space) Then
      DoInsert = True
      lstv_Commands.Hide()
      qcTextEditor.Focus()
    End If
  End Sub

  Private Sub lstv_Commands_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles lstv_Commands.PreviewKeyDown
    ' Keep Enter and Escape in the list so its KeyDown handler sees them.
    If (e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape) Then
      e.IsInputKey = True
    End If
  End Sub

  Private Sub lstv_Commands_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstv_Commands.Click
    DoInsert = True
    lstv_Commands.Hide()
    qcTextEditor.Focus()
  End Sub

  Private Sub lstv_Commands_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstv_Commands.Leave
    ' lastPos is the caret as it was before the trigger character was typed, so that character
    ' sits at index lastPos. Example: typing "." into "ab" gives lastPos 2 and text "ab.".
    ' Choosing "Foo" takes the else branch (3 is not below 3), which yields "ab.Foo", and sets the
    ' caret to 1 + 2 + 3 = 6, the end of the inserted text.
    If (lstv_Commands.SelectedItems.Count > 0 AndAlso DoInsert) Then
      If (lstv_Commands.SelectedItems(0).Tag Is Nothing) Then

        Dim lCountchararter As Integer
        Dim FirstPart As String
        Dim lastPart As String

        If (lastPos + 1 < qcTextEditor.Text.Length) Then
          FirstPart = qcTextEditor.Text.Remove(lastPos + 1)
          lastPart = qcTextEditor.Text.Substring(lastPos + 1)
          lCountchararter = 1
        Else
          FirstPart = qcTextEditor.Text
          lastPart = ""
          lCountchararter = 1
        End If
        qcTextEditor.Text = FirstPart + lstv_Commands.SelectedItems(0).Text + lastPart
        lCountchararter = lCountchararter + (lastPos + lstv_Commands.SelectedItems(0).Text.Length)
        qcTextEditor.SelectionStart = lCountchararter

      Else
        ' Entries that carry a Tag are not inserted; the list is only hidden.
        Dim tagName As String = lstv_Commands.SelectedItems(0).Tag.ToString()
        lstv_Commands.Hide()
      End If
    Else
      ' With no selection or no confirmation, the caret returns to lastPos, just before the
      ' trigger character.
      lstv_Commands.Hide()
      qcTextEditor.SelectionStart = lastPos
    End If
  End Sub

  Private ToolTipItem As ListViewItem   ' the last item user moved the mouse over
  Private Sub ListViewCommands_MouseMove(ByVal sender As Object, _
                                  ByVal e As MouseEventArgs) Handles lstv_Commands.MouseMove

    Dim lView As ListView = CType(sender, ListView)
    Dim item As ListViewItem = lView.GetItemAt(e.X, e.Y)

    ' The tooltip text is refreshed only when the mouse reaches a different item, or the tooltip
    ' is inactive, so it is not reset on every move over the same item.
    If Not (item Is Nothing) AndAlso (toolTip1.Active AndAlso item Is ToolTipItem) = False Then
      ToolTipItem = item
      toolTip1.Active = True
      Dim wItem As WordItemBase
      For Each wItem In IntWordItems
        ' The first source that contains the text supplies the tooltip: its brief description when
        ' the entry is IDescribible, otherwise the plain text.
        If wItem.Contains(item.Text) Then
          Dim wItemEntry As Object = wItem.Item(item.Text)
          If TypeOf wItemEntry Is IDescribible Then
            toolTip1.SetToolTip(lView, CType(wItemEntry, IDescribible).BriefDescription)
          Else
            toolTip1.SetToolTip(lView, item.Text)
          End If
          Return
        End If
      Next
      toolTip1.SetToolTip(lView, item.Text)
    ElseIf (ToolTipItem Is item) Then
      Return
    ElseIf (toolTip1.Active) AndAlso (item Is Nothing) Then
      toolTip1.Active = False
      ToolTipItem = Nothing
    End If
  End Sub

  Private lastPos As Integer
  Private firstPos As Integer

  ''' <summary>
  ''' Runs from KeyPress before the trigger character is inserted, so lastPos is the caret at the
  ''' moment of typing.
  ''' </summary>
  Private Sub RunQuery()
    lastPos = qcTextEditor.SelectionStart
    firstPos = 0
    Dim previusWholeIndex As Integer
    Dim previusIndexFoundNlinePos As Integer
    Dim previusIndexFoundTlinePos As Integer
    Dim formHeigth As Integer
    Dim formWidth As Integer
    previusWholeIndex = PreviusIndexOf(" ")
    previusIndexFoundNlinePos = PreviusIndexOf(vbLf)
    previusIndexFoundTlinePos = PreviusIndexOf(vbTab)

    ' firstPos becomes the start of the current word, the largest of the positions just after the
    ' last space, line feed or tab, or 0 when none is found.
    If (previusWholeIndex > 0) Then
      firstPos = previusWholeIndex
    End If

    If (previusIndexFoundNlinePos > firstPos) Then
      firstPos = previusIndexFoundNlinePos
    End If

    If (previusIndexFoundTlinePos > firstPos) Then
      firstPos = previusIndexFoundTlinePos
    End If

    Dim aValue As String = qcTextEditor.Text.Substring(firstPos, lastPos - firstPos)
    
    ' Without entries the list is not shown, though lastPos has already been updated.
    If (lstv_Commands.Items.Count = 0) Then
      Return
    End If
    
    'compute the suggestion list-window location
    Dim pos As Point = qcTextEditor.GetPositionFromCharIndex(qcTextEditor.SelectionStart)
    ' At the end of the text, the position is taken from the last character and moved right by
    ' that character's rendered width.
    If (qcTextEditor.SelectionStart > 0 AndAlso qcTextEditor.SelectionStart >= qcTextEditor.TextLength) Then
      pos = qcTextEditor.GetPositionFromCharIndex(qcTextEditor.SelectionStart - 1)
      pos.X += TextRenderer.MeasureText(qcTextEditor.Text.Substring(qcTextEditor.SelectionStart - 1, 1), qcTextEditor.Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding).Width
    End If
    ' The list is placed one and a half font heights below the caret line.
    pos.Y = CInt(pos.Y + 1.5 * qcTextEditor.Font.Height)
    formHeigth = Me.Size.Height
    formWidth = Me.Size.Width

    'up|down location
    If (pos.Y + lstv_Commands.Height) > formHeigth Then
      pos.Y = pos.Y - lstv_Commands.Height + qcTextEditor.Font.Height
    End If
    'left|right location
    If (pos.X + lstv_Commands.Width) > formWidth Then
      pos.X = pos.X - lstv_Commands.Width
    End If

    lstv_Commands.Location = pos
    lstv_Commands.Show()

  End Sub

  ''' <summary>
  ''' Scans backward from the caret and returns the index just after the nearest match, or 0 if
  ''' there is none. Example: in "a b" with the caret at 3, the space at index 1 is found and 2 is
  ''' returned.
  ''' </summary>
  Private Function PreviusIndexOf(ByVal character As String) As Integer
    Dim CurrentPos As Integer = qcTextEditor.SelectionStart
    While CurrentPos >= 1
      Debug.Print(qcTextEditor.Text.Substring(CurrentPos - 1, 1))
      If qcTextEditor.Text.Substring(CurrentPos - 1, 1) = character Then
        Return CurrentPos
      End If
      CurrentPos = CurrentPos - 1
    End While
    Return 0
  End Function

  Private Sub qcTextEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles qcTextEditor.Click


    ' Clicking in the editor cancels any pending insertion and closes the list.
    DoInsert = False
    lstv_Commands.Hide()
    qcTextEditor.Focus()

  End Sub

  Private Sub qcTextEditor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles qcTextEditor.KeyPress

    For Each key As Char In IntKeysItems
      If (e.KeyChar = key) Then
        ' Handled stays False, so the trigger character is still typed into the editor after
        ' RunQuery places the list.
        e.Handled = False
        RunQuery()
        Return
      End If
    Next


  End Sub

  Private Sub lstv_Commands_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstv_Commands.MouseWheel

  End Sub


  Private Sub ToolStripButtonClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonClearAll.Click
    Dim lConfirm As DialogResult
    Dim lTextBoxToClear As TextBox

    ' The draft notepad is cleared when it has focus; otherwise the main editor is cleared, in
    ' either case only after the user answers Yes.
    If (TextBoxDraftNotepad.Focused) Then
      lTextBoxToClear = TextBoxDraftNotepad
    Else
      lTextBoxToClear = qcTextEditor
    End If

    lConfirm = MessageBox.Show("Se boorará todo el texto del editor: ", "Cuidado", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
    If lConfirm = DialogResult.Yes Then
      lTextBoxToClear.Clear()
    End If
  End Sub
#End Region


#End Region
End Class
