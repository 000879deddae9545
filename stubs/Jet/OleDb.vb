' Stand-in for the Jet OLE DB provider (System.Data.OleDb throws NotImplementedException under
' Mono). The classes the programs use, over SQLite: a ".mdb" Data Source is a SQLite file, and the
' Jet SQL sent is translated by JetSql. "?" parameters are bound by position, as OLE DB binds them.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Inner As SqliteConnection
        Private ReadOnly _dataSource As String

        Public Sub New(ByVal connectionString As String)
            ' Only the Data Source keyword is read, and Provider and every other keyword are
            ' ignored, whereas the real OleDbConnection rejects a connection string that names no
            ' Provider.
            Dim m As Match = Regex.Match(connectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("The connection string names no Data Source.")
            _dataSource = Jet.LocalPath(m.Groups(1).Value.Trim())
            Inner = New SqliteConnection("Data Source=" & _dataSource & ";Version=3;Pooling=False;Default Timeout=30")
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            If Inner.State = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Jet.CheckFile(_dataSource)
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _built As SqliteCommand

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String)
            CommandText = sql
        End Sub

        Public Sub New(ByVal sql As String, ByVal con As OleDbConnection)
            CommandText = sql
            Connection = con
        End Sub

        ''' <summary>Wraps a command that is already SQLite's (those the command builder makes).</summary>
        Friend Sub New(ByVal built As SqliteCommand)
            _built = built
            CommandText = built.CommandText
        End Sub

        ''' <summary>The SQLite command for the current text and parameters.</summary>
        Friend Function Build() As SqliteCommand
            If _built IsNot Nothing Then Return _built
            Dim cmd As New SqliteCommand(Jet.Translate(CommandText, Connection.Inner), Connection.Inner)
            For Each p As OleDbParameter In Parameters
                cmd.Parameters.Add(New SqliteParameter() With {.Value = If(p.Value, DBNull.Value)})
            Next
            Return cmd
        End Function

        Private Sub CheckOpen()
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                ' The message names ExecuteReader even when ExecuteNonQuery or ExecuteScalar calls
                ' this check, whereas the real class names the method that was called.
                Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            End If
        End Sub

        Public Function ExecuteNonQuery() As Integer
            CheckOpen()
            Dim rows As Integer
            If Jet.TryExport(CommandText, Connection.Inner, rows) Then Return rows
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            CheckOpen()
            Return New OleDbDataReader(Build().ExecuteReader())
        End Function

        Public Function ExecuteScalar() As Object
            CheckOpen()
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' Empty body: unlike the real OleDbCommand, disposing releases nothing, and a SQLite
        ''' command that Build cached or that ExecuteReader created is left alone.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    ''' <summary>The rows of a query, read forward; values as SQLite stores them.</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _r As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            _r = reader
        End Sub

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return _r.GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return _r.GetValue(_r.GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _r.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _r.RecordsAffected
            End Get
        End Property
        ''' <summary>
        ''' Unlike the real OleDbDataReader, whose typed getters throw InvalidCastException when the
        ''' stored type differs, these getters pass the value through Convert, so stored text such
        ''' as "12" is read as a number.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _r.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return _r.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return _r.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return Convert.ToDateTime(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return _r.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return _r.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return _r.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return _r.GetOrdinal(name)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return _r.GetSchemaTable()
        End Function
        ''' <summary>
        ''' Passes the value through Jet.AsText, whereas the real GetString throws
        ''' InvalidCastException for a column that does not hold text.
        ''' </summary>
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Jet.AsText(_r.GetValue(ordinal))
        End Function
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return _r.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return _r.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return _r.IsDBNull(ordinal)
        End Function
        Public Overrides Function NextResult() As Boolean
            Return _r.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return _r.Read()
        End Function
        Public Overrides Sub Close()
            _r.Close()
        End Sub

    End Class

    Public Class OleDbDataAdapter

        Friend ReadOnly Inner As New SqliteDataAdapter()

        Public Property SelectCommand As OleDbCommand
        Public Property InsertCommand As OleDbCommand
        Public Property UpdateCommand As OleDbCommand
        Public Property DeleteCommand As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
            Inner.SelectCommand = selectCommand.Build()
        End Sub

        Public Function Fill(ByVal table As DataTable) As Integer
            Inner.SelectCommand = SelectCommand.Build()
            Return Inner.Fill(table)
        End Function

        Public Function Update(ByVal table As DataTable) As Integer
            Inner.InsertCommand = InsertCommand?.Build()
            Inner.UpdateCommand = UpdateCommand?.Build()
            Inner.DeleteCommand = DeleteCommand?.Build()
            Return Inner.Update(table)
        End Function

    End Class

    ''' <summary>Makes the INSERT, UPDATE and DELETE of an adapter's one-table SELECT (the table needs a key).</summary>
    Public Class OleDbCommandBuilder

        Private ReadOnly _builder As SqliteCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            _builder = New SqliteCommandBuilder(adapter.Inner)
        End Sub

        Public Function GetInsertCommand() As OleDbCommand
            Return New OleDbCommand(_builder.GetInsertCommand())
        End Function

        Public Function GetUpdateCommand() As OleDbCommand
            Return New OleDbCommand(_builder.GetUpdateCommand())
        End Function

        Public Function GetDeleteCommand() As OleDbCommand
            Return New OleDbCommand(_builder.GetDeleteCommand())
        End Function

    End Class

End Namespace
