' Stand-in for DAO, the Jet engine's COM object model (dao360), over SQLite: the members the setup
' program and AFFunctions call. TableDefs, Fields and Indexes read the SQLite schema; Field.Size
' comes from the declared size (VARCHAR(n)), and Update enforces it as Jet does. A recordset holds
' its rows in memory and writes each AddNew/Edit through to the table at Update.
Imports System.Collections
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.DAO

    Public Enum DataTypeEnum As Short
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbText = 10
        dbMemo = 12
        dbBigInt = 16
        dbChar = 18
        dbNumeric = 19
        dbDecimal = 20
        dbFloat = 21
    End Enum

    Public Class DBEngine

        Public ReadOnly Property Workspaces As New Workspaces

        ''' <summary>Writes a compacted copy of srcName to dstName, which must not exist yet.</summary>
        Public Sub CompactDatabase(ByVal srcName As String, ByVal dstName As String)
            Dim target As String = Jet.LocalPath(dstName)
            If File.Exists(target) Then Throw New IOException("Database '" & dstName & "' already exists.")
            Using con As SqliteConnection = Jet.OpenFile(srcName)
                Using cmd As New SqliteCommand("VACUUM INTO ?", con)
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = target})
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspaces
        ''' <summary>
        ''' Any index, even one past the end, gives a new Workspace in this stub, while DAO raises
        ''' "Item not found in this collection" for an index it does not hold.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Workspace
            Get
                Return New Workspace
            End Get
        End Property
    End Class

    Public Class Workspace
        ''' <summary>
        ''' Options, ReadOnly and Connect are ignored here. A database asked for read-only or
        ''' exclusive use still opens for writing, unlike DAO, which honours both requests.
        ''' </summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database
            Return New Database(Name)
        End Function
    End Class

    Public Class Database

        Friend ReadOnly Connection As SqliteConnection
        Public ReadOnly Property TableDefs As TableDefs

        Friend Sub New(ByVal path As String)
            Connection = Jet.OpenFile(path)
            TableDefs = New TableDefs(Me)
        End Sub

        ''' <summary>
        ''' Type, Options and LockEdit are ignored. A recordset over a table can always be edited,
        ''' even one asked for as a snapshot, which DAO opens read-only.
        ''' </summary>
        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal LockEdit As Object = Nothing) As Recordset
            Return New Recordset(Me, Name)
        End Function

        Public Sub Close()
            Connection.Close()
        End Sub

        Friend Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using cmd As New SqliteCommand(sql, Connection)
                For Each v As Object In values
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = If(v, DBNull.Value)})
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

    Public Class TableDefs
        Implements IEnumerable

        Private ReadOnly _db As Database
        Private _names As List(Of String)

        Friend Sub New(ByVal db As Database)
            _db = db
            Refresh()
        End Sub

        Public Sub Refresh()
            _names = New List(Of String)
            Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name", _db.Connection)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        _names.Add(r.GetString(0))
                    End While
                End Using
            End Using
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _names.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As TableDef
            Get
                If TypeOf index Is String Then
                    Dim found As String = _names.Find(Function(n) String.Equals(n, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New IndexOutOfRangeException("Item not found in this collection.")
                    Return New TableDef(_db, found)
                End If
                Return New TableDef(_db, _names(CInt(index)))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _names.Select(Function(n) New TableDef(_db, n)).GetEnumerator()
        End Function

    End Class

    Public Class TableDef

        Public ReadOnly Property Name As String
        Public ReadOnly Property Fields As Fields
        Public ReadOnly Property Indexes As Indexes

        Friend Sub New(ByVal db As Database, ByVal tableName As String)
            Name = tableName
            Fields = New Fields(db, tableName)
            Indexes = New Indexes(db, tableName)
        End Sub

        Public Function CreateField(ByVal Name As String, Optional ByVal Type As Object = DataTypeEnum.dbText, Optional ByVal Size As Object = Nothing) As Field
            Dim f As New Field(Name, DeclaredType(CType(CShort(Type), DataTypeEnum), If(Size Is Nothing, 255, CInt(Size))))
            Return f
        End Function

        Public Function CreateIndex(ByVal Name As String) As Index
            Return New Index(Name)
        End Function

        Private Shared Function DeclaredType(ByVal type As DataTypeEnum, ByVal size As Integer) As String
            Select Case type
                Case DataTypeEnum.dbBoolean : Return "LOGICAL"
                Case DataTypeEnum.dbByte : Return "BYTE"
                Case DataTypeEnum.dbInteger : Return "SHORT"
                Case DataTypeEnum.dbLong : Return "LONG"
                Case DataTypeEnum.dbSingle : Return "SINGLE"
                Case DataTypeEnum.dbDouble, DataTypeEnum.dbFloat : Return "DOUBLE"
                Case DataTypeEnum.dbDate : Return "DATETIME"
                Case DataTypeEnum.dbMemo : Return "MEMO"
                Case DataTypeEnum.dbCurrency : Return "CURRENCY"
                Case DataTypeEnum.dbDecimal, DataTypeEnum.dbNumeric : Return "DECIMAL"
                Case DataTypeEnum.dbBigInt : Return "BIGINT"
                Case Else : Return "VARCHAR(" & size & ") COLLATE NOCASE"
            End Select
        End Function

    End Class

    Public Class Field

        Public ReadOnly Property Name As String
        Friend ReadOnly DeclaredType As String
        Friend Owner As Recordset
        Friend Ordinal As Integer

        Friend Sub New(ByVal fieldName As String, ByVal declared As String)
            Name = fieldName
            DeclaredType = If(declared, "").ToUpperInvariant()
        End Sub

        ''' <summary>The DataTypeEnum value of the declared column type.</summary>
        Public ReadOnly Property Type As Short
            Get
                Dim t As String = DeclaredType
                If t.Contains("CHAR") OrElse t.StartsWith("TEXT") OrElse t = "" Then Return DataTypeEnum.dbText
                If t.StartsWith("MEMO") OrElse t.StartsWith("LONGTEXT") Then Return DataTypeEnum.dbMemo
                If t.StartsWith("LOGICAL") OrElse t.StartsWith("BIT") OrElse t.StartsWith("YESNO") OrElse t.StartsWith("BOOL") Then Return DataTypeEnum.dbBoolean
                If t.StartsWith("BYTE") Then Return DataTypeEnum.dbByte
                If t.StartsWith("SHORT") OrElse t.StartsWith("SMALLINT") Then Return DataTypeEnum.dbInteger
                If t.StartsWith("BIGINT") Then Return DataTypeEnum.dbBigInt
                If t.StartsWith("LONG") OrElse t.StartsWith("INT") OrElse t.StartsWith("COUNTER") OrElse t.StartsWith("AUTOINCREMENT") Then Return DataTypeEnum.dbLong
                If t.StartsWith("SINGLE") OrElse t.StartsWith("REAL") Then Return DataTypeEnum.dbSingle
                If t.StartsWith("DOUBLE") OrElse t.StartsWith("FLOAT") Then Return DataTypeEnum.dbDouble
                If t.StartsWith("DATE") OrElse t.StartsWith("TIME") Then Return DataTypeEnum.dbDate
                If t.StartsWith("CURRENCY") OrElse t.StartsWith("MONEY") Then Return DataTypeEnum.dbCurrency
                If t.StartsWith("DECIMAL") OrElse t.StartsWith("NUMERIC") Then Return DataTypeEnum.dbDecimal
                Return DataTypeEnum.dbText
            End Get
        End Property

        ''' <summary>Characters for text (from VARCHAR(n); 255 when none is declared), bytes for numbers, 0 for memo.</summary>
        Public ReadOnly Property Size As Integer
            Get
                Select Case CType(Type, DataTypeEnum)
                    Case DataTypeEnum.dbText
                        Dim m As Match = Regex.Match(DeclaredType, "\(\s*(\d+)\s*\)")
                        Return If(m.Success, CInt(m.Groups(1).Value), 255)
                    Case DataTypeEnum.dbBoolean, DataTypeEnum.dbByte : Return 1
                    Case DataTypeEnum.dbInteger : Return 2
                    Case DataTypeEnum.dbLong, DataTypeEnum.dbSingle : Return 4
                    Case DataTypeEnum.dbDouble, DataTypeEnum.dbDate, DataTypeEnum.dbCurrency, DataTypeEnum.dbBigInt : Return 8
                    Case DataTypeEnum.dbDecimal : Return 16
                    Case Else : Return 0
                End Select
            End Get
        End Property

        Public Property Value As Object
            Get
                If Owner Is Nothing Then Throw New InvalidOperationException("Operation is not supported for this type of object.")
                Return Owner.GetValue(Ordinal)
            End Get
            Set(ByVal v As Object)
                If Owner Is Nothing Then Throw New InvalidOperationException("Operation is not supported for this type of object.")
                Owner.SetValue(Me, v)
            End Set
        End Property

    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _db As Database
        Private ReadOnly _table As String
        Private _list As New List(Of Field)

        Friend Sub New(ByVal db As Database, ByVal table As String)
            _db = db
            _table = table
            If table IsNot Nothing Then Refresh()
        End Sub

        Friend Sub New(ByVal list As List(Of Field))
            _list = list
        End Sub

        Public Sub Refresh()
            If _table Is Nothing Then Return
            _list = TableColumns(_db.Connection, _table)
        End Sub

        Friend Shared Function TableColumns(ByVal con As SqliteConnection, ByVal table As String) As List(Of Field)
            Dim list As New List(Of Field)
            Using cmd As New SqliteCommand("PRAGMA table_info([" & table & "])", con)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        list.Add(New Field(CStr(r("name")), Convert.ToString(r("type"))))
                    End While
                End Using
            End Using
            Return list
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        ''' <summary>A field by ordinal or by name; Nothing when no field has that name.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                If TypeOf index Is String Then
                    ' For a name that no field has, this stub returns Nothing, while DAO raises
                    ' "Item not found in this collection".
                    Return _list.Find(Function(f) String.Equals(f.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                End If
                Return _list(CInt(index))
            End Get
        End Property

        ''' <summary>Adds a field made by TableDef.CreateField to the table.</summary>
        Public Sub Append(ByVal newField As Field)
            _db.Execute("ALTER TABLE [" & _table & "] ADD COLUMN [" & newField.Name & "] " & newField.DeclaredType)
            Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function

    End Class

    Public Class IndexFields
        Implements IEnumerable
        Friend ReadOnly Names As New List(Of String)
        Public Sub Append(ByVal f As Field)
            Names.Add(f.Name)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Names.GetEnumerator()
        End Function
    End Class

    Public Class Index

        Public Property Name As String
        Public Property IgnoreNulls As Boolean
        Private _fields As New IndexFields

        Friend Sub New(ByVal indexName As String)
            Name = indexName
        End Sub

        ''' <summary>The indexed fields; may be set to a string such as "Text" or "+A;-B".</summary>
        Public Property Fields As Object
            Get
                Return _fields
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is String Then
                    _fields = New IndexFields
                    For Each part As String In CStr(value).Split(";"c)
                        ' The + and - marks are dropped, so a field given as "-B" is indexed in
                        ' ascending order here. In DAO a leading - makes that field descending.
                        If part.Trim() <> "" Then _fields.Names.Add(part.Trim().TrimStart("+"c, "-"c))
                    Next
                Else
                    _fields = CType(value, IndexFields)
                End If
            End Set
        End Property

        Public Function CreateField(ByVal Name As String) As Field
            Return New Field(Name, "")
        End Function

        Friend ReadOnly Property FieldNames As List(Of String)
            Get
                Return _fields.Names
            End Get
        End Property

    End Class

    Public Class Indexes

        Private ReadOnly _db As Database
        Private ReadOnly _table As String

        Friend Sub New(ByVal db As Database, ByVal table As String)
            _db = db
            _table = table
        End Sub

        ''' <summary>SQLite index names are per database; a DAO index is named per table.</summary>
        Private Function StoredName(ByVal name As String) As String
            Return "[" & _table & "_" & name & "]"
        End Function

        Public Sub Append(ByVal idx As Index)
            If idx.FieldNames.Count = 0 Then Throw New InvalidOperationException("No field defined--cannot append Index.")
            Dim sql As String = "CREATE INDEX " & StoredName(idx.Name) & " ON [" & _table & "] (" &
                String.Join(", ", idx.FieldNames.Select(Function(f) "[" & f & "]")) & ")"
            If idx.IgnoreNulls Then sql &= " WHERE " & String.Join(" AND ", idx.FieldNames.Select(Function(f) "[" & f & "] IS NOT NULL"))
            _db.Execute(sql)
        End Sub

        Public Sub Delete(ByVal name As String)
            _db.Execute("DROP INDEX " & StoredName(name))
        End Sub

    End Class

    Public Class Recordset

        Private ReadOnly _db As Database
        Private ReadOnly _table As String
        Private ReadOnly _rows As New List(Of Object())
        Private ReadOnly _fields As Fields
        Private ReadOnly _fieldList As New List(Of Field)
        Private _position As Integer
        Private _buffer As Object()
        Private _dirty As HashSet(Of Integer)
        Private _adding As Boolean

        Private Shared ReadOnly TablePattern As New Regex("^\s*SELECT\s+\*\s+FROM\s+(\[[^\]]+\]|\w+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Friend Sub New(ByVal db As Database, ByVal source As String)
            _db = db
            Dim sql As String
            Dim m As Match = TablePattern.Match(source)
            If m.Success Then
                _table = Jet.Unbracket(m.Groups(1).Value)
                sql = Jet.Translate("SELECT rowid, * FROM [" & _table & "]" & m.Groups(2).Value, db.Connection)
            ElseIf Not source.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                _table = source
                sql = "SELECT rowid, * FROM [" & source & "]"
            Else
                ' Any query other than SELECT * over one table leaves the recordset without a
                ' table, so AddNew and Edit refuse it. DAO can update many dynasets built on such
                ' queries.
                sql = "SELECT NULL, * FROM (" & Jet.Translate(source, db.Connection) & ")"
            End If
            Dim declared As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)
            If _table IsNot Nothing Then
                For Each f As Field In Fields.TableColumns(db.Connection, _table)
                    declared(f.Name) = f
                Next
            End If
            Using cmd As New SqliteCommand(sql, db.Connection)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 1 To r.FieldCount - 1
                        Dim known As Field = Nothing
                        declared.TryGetValue(r.GetName(i), known)
                        Dim f As New Field(r.GetName(i), If(known IsNot Nothing, known.DeclaredType, r.GetDataTypeName(i))) With {.Owner = Me, .Ordinal = i}
                        _fieldList.Add(f)
                    Next
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        _rows.Add(row)
                    End While
                End Using
            End Using
            _fields = New Fields(_fieldList)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return _fields
            End Get
        End Property

        ''' <summary>
        ''' Every row is read when the recordset opens, so this is the full count at once. A DAO
        ''' dynaset or snapshot counts only the records reached so far until MoveLast.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return _position >= _rows.Count
            End Get
        End Property

        Public Sub MoveFirst()
            If _rows.Count = 0 Then Throw New InvalidOperationException("No current record.")
            _position = 0
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("No current record.")
            _position += 1
        End Sub

        Friend Function GetValue(ByVal ordinal As Integer) As Object
            If _buffer IsNot Nothing Then Return _buffer(ordinal)
            If EOF OrElse _position < 0 Then Throw New InvalidOperationException("No current record.")
            Return _rows(_position)(ordinal)
        End Function

        Friend Sub SetValue(ByVal f As Field, ByVal value As Object)
            If _buffer Is Nothing Then Throw New InvalidOperationException("Update or CancelUpdate without AddNew or Edit.")
            If value Is Nothing Then value = DBNull.Value
            If Not Jet.IsNull(value) Then
                Select Case CType(f.Type, DataTypeEnum)
                    Case DataTypeEnum.dbText
                        value = Jet.AsText(value)
                        If CStr(value).Length > f.Size Then Throw New InvalidOperationException("The field is too small to accept the amount of data you attempted to add.  Try inserting or pasting less data.")
                    Case DataTypeEnum.dbMemo
                        value = Jet.AsText(value)
                    Case DataTypeEnum.dbBoolean
                        ' True is stored and read back as the number 1 here, while DAO gives a
                        ' Yes/No field's Value as a Boolean.
                        value = If(CBool(value), 1, 0)
                    Case DataTypeEnum.dbLong, DataTypeEnum.dbInteger, DataTypeEnum.dbByte, DataTypeEnum.dbBigInt, DataTypeEnum.dbDouble, DataTypeEnum.dbSingle, DataTypeEnum.dbDecimal, DataTypeEnum.dbCurrency
                        If TypeOf value Is String Then
                            Dim number As Double
                            If Not Double.TryParse(CStr(value).Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                                Throw New InvalidCastException("Data type conversion error.")
                            End If
                            value = number
                        End If
                        ' The value is converted to a Long without the range check DAO makes. For
                        ' example, 300 goes into a Byte field and 70000 into an Integer field,
                        ' where DAO raises an error.
                        If f.Type <> DataTypeEnum.dbDouble AndAlso f.Type <> DataTypeEnum.dbSingle AndAlso f.Type <> DataTypeEnum.dbDecimal AndAlso f.Type <> DataTypeEnum.dbCurrency Then value = CLng(value)
                End Select
            End If
            _buffer(f.Ordinal) = value
            _dirty.Add(f.Ordinal)
        End Sub

        Public Sub AddNew()
            If _table Is Nothing Then Throw New InvalidOperationException("Cannot update. Database or object is read-only.")
            ReDim _buffer(_fieldList.Count)
            For i As Integer = 0 To _buffer.Length - 1
                _buffer(i) = DBNull.Value
            Next
            _dirty = New HashSet(Of Integer)
            _adding = True
        End Sub

        Public Sub Edit()
            If _table Is Nothing Then Throw New InvalidOperationException("Cannot update. Database or object is read-only.")
            If EOF OrElse _position < 0 Then Throw New InvalidOperationException("No current record.")
            _buffer = CType(_rows(_position).Clone(), Object())
            _dirty = New HashSet(Of Integer)
            _adding = False
        End Sub

        ''' <summary>
        ''' Both arguments are ignored; DAO uses them for batch updates and forced overwrites.
        ''' </summary>
        Public Sub Update(Optional ByVal UpdateType As Integer = 1, Optional ByVal Force As Boolean = False)
            If _buffer Is Nothing Then Throw New InvalidOperationException("Update or CancelUpdate without AddNew or Edit.")
            Dim changed As List(Of Integer) = _dirty.OrderBy(Function(i) i).ToList()
            Dim values As Object() = changed.Select(Function(i) _buffer(i)).ToArray()
            Dim buffer As Object() = _buffer
            If _adding Then
                If changed.Count = 0 Then
                    _db.Execute("INSERT INTO [" & _table & "] DEFAULT VALUES")
                Else
                    _db.Execute("INSERT INTO [" & _table & "] (" & String.Join(", ", changed.Select(Function(i) "[" & _fieldList(i - 1).Name & "]")) & ") VALUES (" &
                                String.Join(", ", changed.Select(Function(i) "?")) & ")", values)
                End If
                Using cmd As New SqliteCommand("SELECT last_insert_rowid()", _db.Connection)
                    buffer(0) = cmd.ExecuteScalar()
                End Using
                _rows.Add(buffer)
            ElseIf changed.Count > 0 Then
                _db.Execute("UPDATE [" & _table & "] SET " & String.Join(", ", changed.Select(Function(i) "[" & _fieldList(i - 1).Name & "] = ?")) & " WHERE rowid = ?",
                            values.Concat({buffer(0)}).ToArray())
                _rows(_position) = buffer
            End If
            ' A failed Update leaves the AddNew or Edit pending, as in DAO.
            _buffer = Nothing
        End Sub

        ''' <summary>Drops a pending AddNew or Edit, as DAO does.</summary>
        Public Sub CancelUpdate()
            If _buffer Is Nothing Then Throw New InvalidOperationException("Update or CancelUpdate without AddNew or Edit.")
            _buffer = Nothing
        End Sub

        ''' <summary>Deletes the current record, not one pending from AddNew.</summary>
        Public Sub Delete()
            If EOF OrElse _position < 0 Then Throw New InvalidOperationException("No current record.")
            ' DAO leaves a deleted record current, though unreadable, until the next move, so
            ' MoveNext then reaches the record after it. Here the row is removed at once, and the
            ' current position already holds that following record.
            _db.Execute("DELETE FROM [" & _table & "] WHERE rowid = ?", _rows(_position)(0))
            _rows.RemoveAt(_position)
        End Sub

        Public Sub Close()
            ' Only a pending AddNew or Edit is dropped; the rows stay readable and editable. DAO
            ' raises an error on any use of a closed recordset.
            _buffer = Nothing
        End Sub

    End Class

End Namespace
