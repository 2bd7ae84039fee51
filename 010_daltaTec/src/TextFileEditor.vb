''' <summary>
''' Loads a text file into memory, fills bracketed placeholders with values from a data row, table
''' or dictionary, and writes the result to disk. Open keeps both the text as read and a working
''' copy. ReplaceFields edits the working copy, and Save or SaveAs write it out. Every Boolean
''' method logs exceptions and returns False instead of throwing.
''' </summary>
Public Class TextFileEditor
    Inherits UtilityBase

    Private strm As System.IO.StreamReader
    Private writer As System.IO.StreamWriter

    Public Const DefaultBeginFielddeLimiter As String = "["
    Public Const DefaultClosingFielddeLimiter As String = "]"

    ''' <summary>
    ''' Shared by every instance, so all editors use the same delimiters, which nothing shown
    ''' changes.
    ''' </summary>
    Private Shared intBeginFielddeLimiter As String = DefaultBeginFielddeLimiter
    Private Shared intClosingFielddeLimiter As String = DefaultClosingFielddeLimiter

    ''' <summary>
    ''' intText keeps the text as read so ReloadOriginalText can undo edits; newText is what
    ''' replacements change and saves write.
    ''' </summary>
    Private intText As String = ""
    Private newText As String = ""

    Private intFileName As String = ""


    ''' <summary>
    ''' A missing file returns False at once; a read error is logged and the function ends without
    ''' Return, yielding False.
    ''' </summary>
    Public Function Open(ByVal FileName As String) As Boolean

        If Not System.IO.File.Exists(FileName) Then
            Return False
        End If

        Try
            strm = New System.IO.StreamReader(FileName)
            intFileName = FileName
            intText = strm.ReadToEnd()
            newText = intText
            strm.Close()

            Return True
        Catch ex As Exception
            Log(Me, "Error al abrir archivo", ex)
        End Try

    End Function

    Public Function Save() As Boolean

        Try

            ' Overwrites the file remembered by Open; before a successful Open that name is empty
            ' and the failure is logged.
            writer = New System.IO.StreamWriter(intFileName, False)
            writer.Write(newText)
            writer.Flush()
            writer.Close()

            Return True

        Catch ex As Exception
            Log(Me, "Error al guardar archivo", ex)
        End Try

    End Function

    Public Function SaveAs(ByVal NewFileName As String) As Boolean
        Try

            Dim dir As String = System.IO.Path.GetDirectoryName(NewFileName)

            ' A bare file name has no directory part and skips folder creation; the stored name
            ' stays unchanged, so Save still targets the opened file.
            If Not String.IsNullOrEmpty(dir) AndAlso Not System.IO.Directory.Exists(dir) Then
                System.IO.Directory.CreateDirectory(dir)
            End If

            writer = New System.IO.StreamWriter(NewFileName, False)
            writer.Write(newText)
            writer.Flush()
            writer.Close()

            Return True

        Catch ex As Exception
            Log(Me, "Error al guardar archivo", ex)
        End Try
    End Function

    Public Sub ReloadOriginalText()
        newText = intText
    End Sub

    Public Function ReplaceFields(ByVal tbl As Object) As Boolean
        Try

            ' Edits accumulate, so a second call finds placeholders already filled unless
            ' ReloadOriginalText ran between.
            If newText = "" Then
                Return False
            End If

            If TypeOf tbl Is System.Data.DataTable Then

                Dim t As System.Data.DataTable
                t = DirectCast(tbl, System.Data.DataTable)
                Dim c As System.Data.DataColumn
                For Each c In t.Columns
                    ' Only the first row is used, and an empty table throws here, returning False;
                    ' caption Nombre with value Ana turns [Nombre] into Ana, and DBNull becomes
                    ' empty.
                    newText = newText.Replace(intBeginFielddeLimiter & c.Caption & intClosingFielddeLimiter, If(IsDBNull(t.Rows(0)(c)), "", CStr(t.Rows(0)(c))))
                Next

            ElseIf TypeOf tbl Is System.Data.DataRow Then
                Dim r As System.Data.DataRow
                r = DirectCast(tbl, System.Data.DataRow)

                Dim c As System.Data.DataColumn
                For Each c In r.Table.Columns
                    newText = newText.Replace(intBeginFielddeLimiter & c.Caption & intClosingFielddeLimiter, If(IsDBNull(r(c)), "", CStr(r(c))))
                Next
            ElseIf TypeOf tbl Is Generic.Dictionary(Of String, Object) Then
                Dim dic As Generic.Dictionary(Of String, Object)
                dic = DirectCast(tbl, Generic.Dictionary(Of String, Object))

                ' String.Replace is case-sensitive, and a value containing another key's
                ' placeholder may be replaced again later.
                For Each key As String In dic.Keys
                    newText = newText.Replace(intBeginFielddeLimiter & key & intClosingFielddeLimiter, dic(key))
                Next
            ElseIf TypeOf tbl Is System.Collections.Hashtable Then

                Dim hash As System.Collections.Hashtable
                hash = DirectCast(tbl, System.Collections.Hashtable)

                For Each key As String In hash.Keys
                    newText = newText.Replace(intBeginFielddeLimiter & key & intClosingFielddeLimiter, hash.Item(key))
                Next
            End If

            ' Unrecognised argument types leave the text unchanged yet still return True.
            Return True
        Catch ex As Exception
            Log("Error al reemplazar campos", ex)
        End Try

    End Function

End Class
