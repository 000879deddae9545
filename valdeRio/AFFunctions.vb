Option Explicit On

Imports OleDb

''' <summary>
''' Data access and helpers shared by Address Finder and its setup program. dbCon points at the
''' main address database and stays closed between uses: callers open and close it themselves.
''' </summary>
Public Module AFFunctions

    Public dbCon As OleDbConnection
    Public dbCustomCon As OleDbConnection

    Private Function connectionString(ByVal dbPath As String, ByVal extraConnOptions As String) As String

        ' Access 2007 databases need the ACE provider; older ones open through Jet.
        If dbPath.Trim.ToLower.EndsWith(".accdb") Then
            Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & dbPath & extraConnOptions
        End If
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath & extraConnOptions

    End Function

    ''' <summary>
    ''' Points dbCon at the database and tries it once; False when it cannot be opened. dbCon is
    ''' left closed either way.
    ''' </summary>
    Public Function setDBConnection(ByVal dbPath As String, ByVal extraConnOptions As String) As Boolean

        dbCon = New OleDbConnection(connectionString(dbPath, extraConnOptions))
        Return canOpen(dbCon)

    End Function

    ''' <summary>As setDBConnection, for dbCustomCon (a custom or BS7666 source database).</summary>
    Public Function setCustDBConnection(ByVal dbPath As String, ByVal extraConnOptions As String) As Boolean

        dbCustomCon = New OleDbConnection(connectionString(dbPath, extraConnOptions))
        Return canOpen(dbCustomCon)

    End Function

    Private Function canOpen(ByVal con As OleDbConnection) As Boolean

        Try
            con.Open()
            con.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts AddressPoint records in the main database: of one data type unless dataType is "",
    ''' and only street records (those with an end point) when streetsOnly is set. 0 when the table
    ''' cannot be read. dbLocation is not used: every caller counts in the main database.
    ''' </summary>
    Public Function countDBRecords(ByVal dbLocation As String, ByVal dataType As String, ByVal streetsOnly As Boolean) As Long

        Dim sql As String = "SELECT Count(*) FROM AddressPoint WHERE 1 = 1"
        Dim cmd As New OleDbCommand("", dbCon)

        If dataType.Trim <> "" Then
            sql = sql & " AND DataType = ?"
            cmd.Parameters.AddWithValue("DataType", dataType.Trim)
        End If
        If streetsOnly Then
            sql = sql & " AND End_Easting Is Not Null"
        End If
        cmd.CommandText = sql

        Try
            dbCon.Open()
            countDBRecords = CLng(cmd.ExecuteScalar())
        Catch ex As Exception
            countDBRecords = 0
        Finally
            dbCon.Close()
        End Try

    End Function

    ''' <summary>
    ''' How many index entries hold the word: AddressTextFrequency's Number for it, summed over the
    ''' matching words when it ends in the % wildcard. 0 when none does.
    ''' </summary>
    Public Function countHits(ByVal word As String) As Long

        Dim cmd As OleDbCommand
        Dim result As Object

        If word.EndsWith("%") Then
            cmd = New OleDbCommand("SELECT Sum([Number]) FROM AddressTextFrequency WHERE [Text] Like ?", dbCon)
        Else
            cmd = New OleDbCommand("SELECT Sum([Number]) FROM AddressTextFrequency WHERE [Text] = ?", dbCon)
        End If
        cmd.Parameters.AddWithValue("Text", word)

        Try
            dbCon.Open()
            result = cmd.ExecuteScalar()
        Finally
            dbCon.Close()
        End Try

        If result Is Nothing OrElse IsDBNull(result) Then Return 0
        Return CLng(result)

    End Function

    ''' <summary>
    ''' The distinct values of table.field from the main database, for a combo box. With
    ''' addBuiltIn the list starts with the entry for all data ("ALL DATATYPES" when allAsText and
    ''' there are data types, else "") and the built-in ADDRESS type when it has records.
    ''' </summary>
    Public Function getFilteredList(ByVal useDistinct As Boolean, ByVal table As String, ByVal field As String, ByVal whereClause As String,
                                    ByVal addBuiltIn As Boolean, ByVal allAsText As Boolean, ByVal extra1 As String, ByVal extra2 As String) As Array

        Dim items As New List(Of String)
        Dim sql As String = "SELECT DISTINCT [" & field & "] FROM [" & table & "]"
        Dim rdr As OleDbDataReader

        If whereClause.Trim <> "" Then sql = sql & " WHERE " & whereClause
        sql = sql & " ORDER BY [" & field & "]"

        Try
            dbCon.Open()
            rdr = New OleDbCommand(sql, dbCon).ExecuteReader
            While rdr.Read
                If Not IsDBNull(rdr(0)) Then items.Add(CStr(rdr(0)))
            End While
            rdr.Close()
        Finally
            dbCon.Close()
        End Try

        If addBuiltIn Then
            If countDBRecords("", "ADDRESS", False) > 0 And Not items.Contains("ADDRESS") Then
                items.Insert(0, "ADDRESS")
            End If
            If items.Count > 0 Or Not allAsText Then
                items.Insert(0, If(allAsText, "ALL DATATYPES", ""))
            End If
        End If

        Return items.ToArray

    End Function

    ''' <summary>
    ''' Empties a table, or the rows of it that whereClause selects. modifier (e.g. DISTINCTROW)
    ''' goes after DELETE. Returns "Success", or "code-message" when the delete fails.
    ''' </summary>
    Public Function deleteFromTable(ByVal table As String, ByVal whereClause As String, ByVal modifier As String) As String

        Dim sql As String = "DELETE " & modifier & " * FROM " & table
        If whereClause.Trim <> "" Then sql = sql & " WHERE " & whereClause

        Try
            dbCon.Open()
            Call New OleDbCommand(sql, dbCon).ExecuteNonQuery()
            Return "Success"
        Catch ex As Exception
            ' Callers split the result at its first "-", so the code carries no sign.
            Return Math.Abs(ex.GetHashCode) & "-" & ex.Message
        Finally
            dbCon.Close()
        End Try

    End Function

    ''' <summary>Drops a table from the main database; False when it could not (e.g. no such table).</summary>
    Public Function dropTable(ByVal table As String) As Boolean

        Try
            dbCon.Open()
            Call New OleDbCommand("DROP TABLE " & table, dbCon).ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            dbCon.Close()
        End Try

    End Function

    ''' <summary>
    ''' Compacts the database through a temporary copy at tempPath, which then replaces it. dbCon
    ''' must be closed.
    ''' </summary>
    Public Sub compactDatabase(ByVal dbPath As String, ByVal tempPath As String)

        Dim engine As New DAO.DBEngine

        If IO.File.Exists(tempPath) Then IO.File.Delete(tempPath)
        engine.CompactDatabase(dbPath, tempPath)
        IO.File.Delete(dbPath)
        IO.File.Move(tempPath, dbPath)

    End Sub

    ''' <summary>Splits a delimited line, leaving delimiters inside quotes alone; quotes are kept and empty fields stay.</summary>
    Public Function splitString(ByVal line As String, ByVal delimiter As String, ByVal quote As Char) As String()

        Dim fields As New List(Of String)
        Dim current As New System.Text.StringBuilder
        Dim inQuotes As Boolean = False

        For Each c As Char In line
            If c = quote Then
                inQuotes = Not inQuotes
                current.Append(c)
            ElseIf Not inQuotes And c = delimiter Then
                fields.Add(current.ToString)
                current.Clear()
            Else
                current.Append(c)
            End If
        Next
        fields.Add(current.ToString)

        Return fields.ToArray

    End Function

    ''' <summary>The index-th (1-based) piece of text between delimiters; "" when there is none.</summary>
    Public Function Extract(ByVal text As String, ByVal delimiter As String, ByVal index As Integer) As String

        Dim pieces() As String = text.Split(New String() {delimiter}, StringSplitOptions.None)

        If index < 1 Or index > pieces.Length Then Return ""
        Return pieces(index - 1)

    End Function

    ''' <summary>How many times find occurs in text, not overlapping.</summary>
    Public Function countOccurrence(ByVal text As String, ByVal find As String) As Integer

        Dim count As Integer = 0
        Dim position As Integer

        If String.IsNullOrEmpty(text) Or String.IsNullOrEmpty(find) Then Return 0
        position = text.IndexOf(find)
        While position >= 0
            count += 1
            position = text.IndexOf(find, position + find.Length)
        End While

        Return count

    End Function

    ''' <summary>Shows an error to the user; with debug on, with its number and where it happened.</summary>
    Public Sub XG_Error(ByVal debug As Boolean, ByVal message As String, ByVal errNumber As Object, ByVal appName As String, ByVal procName As String, ByVal formName As String)

        Dim text As String = message

        If debug Then
            text = text & vbCrLf & vbCrLf & "Error number: " & CStr(errNumber) & vbCrLf & "Procedure: " & procName
            If formName <> "" Then text = text & vbCrLf & "Form: " & formName
        End If
        MessageBox.Show(text, appName, MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' First-run configuration, before the registration dialog: points the INI functions at
    ''' XG_ADD.INI beside the program and brings its structure up to date. False when it cannot.
    ''' </summary>
    Public Function updateConfig() As Boolean

        INIFunctions.setSysINILocation(My.Application.Info.DirectoryPath & "\XG_ADD.INI")
        Return INIFunctions.updateINIStructure()

    End Function

End Module
