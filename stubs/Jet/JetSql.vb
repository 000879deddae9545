' Stand-in for the Jet database engine (shared by the OleDb and DAO stand-ins in this folder).
' A ".mdb" path is a SQLite file. JetSql turns the Jet SQL that the programs send into SQLite SQL
' and gives SQLite the Jet functions it lacks: Jet's "&" (Null counts as ""), IIf, Left, Right,
' Mid, Len, InStr, CInt and Str.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.Jet

    Public Module JetSql

        ''' <summary>A Windows path as the programs write it, for this machine's file system.</summary>
        Public Function LocalPath(ByVal path As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then path = path.Replace("\"c, "/"c)
            Return path
        End Function

        ''' <summary>Opens a SQLite connection to a ".mdb" file with the Jet functions registered.</summary>
        Public Function OpenFile(ByVal path As String) As SqliteConnection
            CheckFile(path)
            Dim con As New SqliteConnection("Data Source=" & LocalPath(path) & ";Version=3;Pooling=False;Default Timeout=30")
            con.Open()
            Using cmd As New SqliteCommand("PRAGMA synchronous=OFF", con)
                cmd.ExecuteNonQuery()
            End Using
            Return con
        End Function

        ''' <summary>Jet opens only a database that exists (SQLite would make a new one); the Jet functions are registered first.</summary>
        Friend Sub CheckFile(ByVal path As String)
            RegisterFunctions()
            If Not IO.File.Exists(LocalPath(path)) Then Throw New IOException("Could not find file '" & path & "'.")
        End Sub

        Private _registered As Boolean

        Private Sub RegisterFunctions()
            If _registered Then Return
            For Each t As Type In GetType(JetSql).Assembly.GetTypes()
                If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso t.GetCustomAttributes(GetType(SqliteFunctionAttribute), False).Length > 0 Then
                    SqliteFunction.RegisterFunction(t)
                End If
            Next
            _registered = True
        End Sub

#Region "Tokens"

        Friend Enum TokenKind
            Word
            Bracketed
            Text
            Number
            Symbol
            Parameter
        End Enum

        Friend Class Token
            Public Kind As TokenKind
            Public Value As String
            Public Sub New(ByVal k As TokenKind, ByVal v As String)
                Kind = k
                Value = v
            End Sub
            Public Function IsWord(ByVal ParamArray words As String()) As Boolean
                If Kind <> TokenKind.Word Then Return False
                For Each w As String In words
                    If String.Equals(Value, w, StringComparison.OrdinalIgnoreCase) Then Return True
                Next
                Return False
            End Function
            Public Function IsSymbol(ByVal s As String) As Boolean
                Return Kind = TokenKind.Symbol AndAlso Value = s
            End Function
            Public Overrides Function ToString() As String
                Return Value
            End Function
        End Class

        Friend Function Tokenize(ByVal sql As String) As List(Of Token)
            Dim tokens As New List(Of Token)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = """"c OrElse c = "'"c Then
                    ' Jet takes both quote marks for text; a doubled mark stands for itself.
                    Dim sb As New StringBuilder
                    i += 1
                    While i < sql.Length
                        If sql(i) = c Then
                            If i + 1 < sql.Length AndAlso sql(i + 1) = c Then
                                sb.Append(c)
                                i += 2
                                Continue While
                            End If
                            Exit While
                        End If
                        sb.Append(sql(i))
                        i += 1
                    End While
                    i += 1
                    tokens.Add(New Token(TokenKind.Text, "'" & sb.ToString().Replace("'", "''") & "'"))
                ElseIf c = "["c Then
                    Dim close As Integer = sql.IndexOf("]"c, i)
                    tokens.Add(New Token(TokenKind.Bracketed, sql.Substring(i, close - i + 1)))
                    i = close + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < sql.Length AndAlso Char.IsDigit(sql(i + 1)) AndAlso (tokens.Count = 0 OrElse tokens(tokens.Count - 1).Kind = TokenKind.Symbol)) Then
                    Dim start As Integer = i
                    While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                        i += 1
                    End While
                    tokens.Add(New Token(TokenKind.Number, sql.Substring(start, i - start)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                    Dim start As Integer = i
                    While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "#"c)
                        i += 1
                    End While
                    tokens.Add(New Token(TokenKind.Word, sql.Substring(start, i - start)))
                ElseIf c = "?"c Then
                    tokens.Add(New Token(TokenKind.Parameter, "?"))
                    i += 1
                Else
                    Dim two As String = If(i + 1 < sql.Length, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" Then
                        tokens.Add(New Token(TokenKind.Symbol, two))
                        i += 2
                    Else
                        tokens.Add(New Token(TokenKind.Symbol, c.ToString()))
                        i += 1
                    End If
                End If
            End While
            Return tokens
        End Function

        Private Function Join(ByVal tokens As IEnumerable(Of Token)) As String
            Dim sb As New StringBuilder
            Dim previous As Token = Nothing
            For Each t As Token In tokens
                If previous IsNot Nothing AndAlso Not (previous.IsSymbol(".") OrElse t.IsSymbol(".") OrElse t.IsSymbol(",") OrElse t.IsSymbol(")") OrElse previous.IsSymbol("(") OrElse (t.IsSymbol("(") AndAlso previous.Kind = TokenKind.Word AndAlso Not IsKeyword(previous))) Then
                    sb.Append(" "c)
                End If
                sb.Append(t.Value)
                previous = t
            Next
            Return sb.ToString()
        End Function

        Private ReadOnly Keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "IN", "ON", "AS", "JOIN", "INNER", "LEFT", "RIGHT",
            "OUTER", "INTO", "VALUES", "SET", "UPDATE", "DELETE", "INSERT", "ORDER", "GROUP", "BY", "HAVING",
            "IS", "NULL", "LIKE", "BETWEEN", "DISTINCT", "DISTINCTROW", "CREATE", "TABLE", "DROP", "ASC", "DESC",
            "CASE", "WHEN", "THEN", "ELSE", "END"}

        Private Function IsKeyword(ByVal t As Token) As Boolean
            Return t.Kind = TokenKind.Word AndAlso Keywords.Contains(t.Value)
        End Function

#End Region

#Region "Translation"

        ''' <summary>
        ''' Only these eight Jet functions are renamed. Any other Jet function, such as UCase,
        ''' reaches SQLite under its own name.
        ''' </summary>
        Private ReadOnly FunctionNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"Left", "JET_LEFT"}, {"Right", "JET_RIGHT"}, {"Mid", "JET_MID"}, {"Len", "JET_LEN"},
            {"InStr", "JET_INSTR"}, {"CInt", "JET_CINT"}, {"Str", "JET_STR"}, {"Trim", "JET_TRIM"}}

        ''' <summary>Jet SQL as the programs send it, turned into SQLite SQL.</summary>
        Public Function Translate(ByVal sql As String, Optional ByVal con As SqliteConnection = Nothing) As String
            Dim tokens As List(Of Token) = Tokenize(sql)
            If tokens.Count = 0 Then Return sql
            Dim first As Token = tokens(0)

            For i As Integer = tokens.Count - 1 To 0 Step -1
                Dim t As Token = tokens(i)
                Dim afterDot As Boolean = i > 0 AndAlso tokens(i - 1).IsSymbol(".")
                Dim nextIsParen As Boolean = i + 1 < tokens.Count AndAlso tokens(i + 1).IsSymbol("(")
                If t.IsWord("DISTINCTROW") Then
                    ' DISTINCTROW folds the rows a join repeats; over one table it keeps every row.
                    If first.IsWord("SELECT", "INSERT") AndAlso HasJoin(tokens) Then
                        t.Value = "DISTINCT"
                    Else
                        tokens.RemoveAt(i)
                    End If
                ElseIf t.Kind = TokenKind.Word AndAlso nextIsParen AndAlso Not afterDot AndAlso FunctionNames.ContainsKey(t.Value) Then
                    t.Value = FunctionNames(t.Value)
                ElseIf t.IsWord("Yes", "True") AndAlso Not afterDot Then
                    ' Jet's True is -1, but here Yes and True become 1, matching the 1 that
                    ' Recordset stores for a True Boolean.
                    t.Value = "1"
                    t.Kind = TokenKind.Number
                ElseIf t.IsWord("No", "False") AndAlso Not afterDot Then
                    t.Value = "0"
                    t.Kind = TokenKind.Number
                ElseIf t.IsWord("ON") AndAlso ((i > 0 AndAlso tokens(i - 1).IsSymbol(",")) OrElse (i + 1 < tokens.Count AndAlso tokens(i + 1).IsSymbol(","))) Then
                    ' A field named ON, in a list of fields (Address Point's Organisation Name).
                    t.Value = "[ON]"
                    t.Kind = TokenKind.Bracketed
                ElseIf t.IsWord("Index", "Key", "Text", "Number") AndAlso Not nextIsParen Then
                    t.Value = "[" & t.Value & "]"
                    t.Kind = TokenKind.Bracketed
                ElseIf t.IsSymbol(",") AndAlso i + 1 < tokens.Count AndAlso (tokens(i + 1).IsSymbol(")") OrElse tokens(i + 1).IsSymbol(",")) Then
                    ' An empty argument, as in IIf(x, y, ), is Null.
                    tokens.Insert(i + 1, New Token(TokenKind.Word, "NULL"))
                End If
            Next

            ' "Delete * From t" and "Delete t.* From t" lose the star.
            If first.IsWord("DELETE") Then
                Dim f As Integer = tokens.FindIndex(Function(x) x.IsWord("FROM"))
                If f > 1 Then tokens.RemoveRange(1, f - 1)
            End If

            If first.IsWord("UPDATE") Then UnqualifySetTargets(tokens)
            ReplaceIIf(tokens)
            ' Only tables created through Translate get NOCASE text columns. Jet compares all text
            ' without case, while a column made any other way keeps SQLite's case-sensitive = and
            ' ORDER BY.
            If first.IsWord("CREATE") Then CompareTextWithoutCase(tokens)
            ReplaceConcatenation(tokens)
            If first.IsWord("INSERT") AndAlso con IsNot Nothing Then ExpandInsertStar(tokens, con)
            ' LIKE's * and ? wildcards, the Mod operator and + between texts all reach SQLite
            ' unchanged. There * and ? match only themselves, Mod is not an operator, and + adds
            ' two texts as numbers rather than joining them.
            Return Join(tokens)
        End Function

        ''' <summary>Jet compares text without regard to case: text columns made here do the same.</summary>
        Private Sub CompareTextWithoutCase(ByVal tokens As List(Of Token))
            For i As Integer = tokens.Count - 1 To 0 Step -1
                If tokens(i).IsWord("VARCHAR", "CHAR", "TEXT", "MEMO") AndAlso (i = 0 OrElse Not tokens(i - 1).IsSymbol(".")) Then
                    Dim e As Integer = i
                    If i + 3 < tokens.Count AndAlso tokens(i + 1).IsSymbol("(") Then e = i + 3
                    tokens.Insert(e + 1, New Token(TokenKind.Word, "COLLATE NOCASE"))
                End If
            Next
        End Sub

        ''' <summary>
        ''' IIf(c, a, b) becomes a CASE: in a Jet query IIf evaluates only the part it returns, so
        ''' IIf(x = "", Null, CInt(x)) never converts the empty text.
        ''' </summary>
        Private Sub ReplaceIIf(ByVal tokens As List(Of Token))
            Dim i As Integer = tokens.FindLastIndex(Function(x) x.IsWord("IIf"))
            While i >= 0
                If i + 1 < tokens.Count AndAlso tokens(i + 1).IsSymbol("(") Then
                    Dim args As New List(Of List(Of Token)) From {New List(Of Token)}
                    Dim depth As Integer = 0
                    Dim j As Integer = i + 2
                    While depth > 0 OrElse Not tokens(j).IsSymbol(")")
                        If tokens(j).IsSymbol("(") Then depth += 1
                        If tokens(j).IsSymbol(")") Then depth -= 1
                        If depth = 0 AndAlso tokens(j).IsSymbol(",") Then
                            args.Add(New List(Of Token))
                        Else
                            args(args.Count - 1).Add(tokens(j))
                        End If
                        j += 1
                    End While
                    Dim replacement As New List(Of Token) From {New Token(TokenKind.Symbol, "("), New Token(TokenKind.Word, "CASE"), New Token(TokenKind.Word, "WHEN"), New Token(TokenKind.Symbol, "(")}
                    replacement.AddRange(args(0))
                    replacement.AddRange({New Token(TokenKind.Symbol, ")"), New Token(TokenKind.Word, "THEN"), New Token(TokenKind.Symbol, "(")})
                    replacement.AddRange(args(1))
                    replacement.AddRange({New Token(TokenKind.Symbol, ")"), New Token(TokenKind.Word, "ELSE"), New Token(TokenKind.Symbol, "(")})
                    replacement.AddRange(args(2))
                    replacement.AddRange({New Token(TokenKind.Symbol, ")"), New Token(TokenKind.Word, "END"), New Token(TokenKind.Symbol, ")")})
                    tokens.RemoveRange(i, j - i + 1)
                    tokens.InsertRange(i, replacement)
                End If
                i = If(i = 0, -1, tokens.FindLastIndex(i - 1, Function(x) x.IsWord("IIf")))
            End While
        End Sub

        Private Function HasJoin(ByVal tokens As List(Of Token)) As Boolean
            Dim f As Integer = tokens.FindIndex(Function(x) x.IsWord("FROM"))
            If f < 0 Then Return False
            Dim depth As Integer = 0
            For i As Integer = f + 1 To tokens.Count - 1
                Dim t As Token = tokens(i)
                If t.IsSymbol("(") Then depth += 1
                If t.IsSymbol(")") Then depth -= 1
                If t.IsWord("JOIN") Then Return True
                If depth = 0 AndAlso t.IsSymbol(",") Then Return True
                If depth = 0 AndAlso t.IsWord("WHERE", "GROUP", "ORDER") Then Exit For
            Next
            Return False
        End Function

        ''' <summary>SQLite takes no table name before a column in SET: "SET t.a = 1" becomes "SET a = 1".</summary>
        Private Sub UnqualifySetTargets(ByVal tokens As List(Of Token))
            Dim s As Integer = tokens.FindIndex(Function(x) x.IsWord("SET"))
            If s < 0 Then Return
            Dim depth As Integer = 0
            Dim i As Integer = s + 1
            Dim atTarget As Boolean = True
            While i < tokens.Count
                Dim t As Token = tokens(i)
                If depth = 0 AndAlso t.IsWord("WHERE") Then Exit While
                If atTarget AndAlso i + 2 < tokens.Count AndAlso tokens(i + 1).IsSymbol(".") Then
                    tokens.RemoveRange(i, 2)
                End If
                atTarget = False
                t = tokens(i)
                If t.IsSymbol("(") Then depth += 1
                If t.IsSymbol(")") Then depth -= 1
                If depth = 0 AndAlso t.IsSymbol(",") Then atTarget = True
                i += 1
            End While
        End Sub

        ''' <summary>
        ''' Jet's "a &amp; b &amp; c" becomes JET_CAT(a, b, c), which counts Null as "" (and gives Null
        ''' only when every part is Null). "&amp;" binds looser than arithmetic and tighter than
        ''' comparisons, so an operand runs to the nearest comparison, keyword, comma or bracket.
        ''' </summary>
        Private Sub ReplaceConcatenation(ByVal tokens As List(Of Token))
            Dim i As Integer = tokens.FindIndex(Function(x) x.IsSymbol("&"))
            While i >= 0
                Dim startIndex As Integer = OperandStart(tokens, i - 1)
                Dim parts As New List(Of List(Of Token))
                parts.Add(tokens.GetRange(startIndex, i - startIndex))
                Dim j As Integer = i
                While j < tokens.Count AndAlso tokens(j).IsSymbol("&")
                    Dim e As Integer = OperandEnd(tokens, j + 1)
                    parts.Add(tokens.GetRange(j + 1, e - j))
                    j = e + 1
                End While
                Dim replacement As New List(Of Token)
                replacement.Add(New Token(TokenKind.Word, "JET_CAT"))
                replacement.Add(New Token(TokenKind.Symbol, "("))
                For p As Integer = 0 To parts.Count - 1
                    If p > 0 Then replacement.Add(New Token(TokenKind.Symbol, ","))
                    replacement.AddRange(parts(p))
                Next
                replacement.Add(New Token(TokenKind.Symbol, ")"))
                tokens.RemoveRange(startIndex, j - startIndex)
                tokens.InsertRange(startIndex, replacement)
                i = tokens.FindIndex(Function(x) x.IsSymbol("&"))
            End While
        End Sub

        Private Function Stops(ByVal t As Token) As Boolean
            If t.Kind = TokenKind.Symbol Then Return t.Value = "," OrElse t.Value = "=" OrElse t.Value = "<>" OrElse t.Value = "<" OrElse t.Value = ">" OrElse t.Value = "<=" OrElse t.Value = ">=" OrElse t.Value = "&" OrElse t.Value = ";"
            Return IsKeyword(t) AndAlso Not t.IsWord("NULL")
        End Function

        Private Function OperandStart(ByVal tokens As List(Of Token), ByVal i As Integer) As Integer
            Dim depth As Integer = 0
            While i >= 0
                Dim t As Token = tokens(i)
                If t.IsSymbol(")") Then
                    depth += 1
                ElseIf t.IsSymbol("(") Then
                    If depth = 0 Then Return i + 1
                    depth -= 1
                ElseIf depth = 0 AndAlso Stops(t) Then
                    Return i + 1
                End If
                i -= 1
            End While
            Return 0
        End Function

        Private Function OperandEnd(ByVal tokens As List(Of Token), ByVal i As Integer) As Integer
            Dim depth As Integer = 0
            While i < tokens.Count
                Dim t As Token = tokens(i)
                If t.IsSymbol("(") Then
                    depth += 1
                ElseIf t.IsSymbol(")") Then
                    If depth = 0 Then Return i - 1
                    depth -= 1
                ElseIf depth = 0 AndAlso Stops(t) Then
                    Return i - 1
                End If
                i += 1
            End While
            Return tokens.Count - 1
        End Function

        ''' <summary>
        ''' Jet fills "INSERT INTO t SELECT s.* FROM s" by column name; SQLite would fill it by
        ''' position, so the columns the two tables share are named on both sides.
        ''' </summary>
        Private Sub ExpandInsertStar(ByVal tokens As List(Of Token), ByVal con As SqliteConnection)
            If tokens.Count < 6 OrElse Not tokens(1).IsWord("INTO") Then Return
            Dim s As Integer = tokens.FindIndex(Function(x) x.IsWord("SELECT"))
            If s <> 3 Then Return
            Dim k As Integer = s + 1
            If tokens(k).IsWord("DISTINCT") Then k += 1
            Dim source As String
            Dim length As Integer
            If tokens(k).IsSymbol("*") Then
                Dim f As Integer = tokens.FindIndex(Function(x) x.IsWord("FROM"))
                source = Unbracket(tokens(f + 1).Value)
                length = 1
            ElseIf k + 2 < tokens.Count AndAlso tokens(k + 1).IsSymbol(".") AndAlso tokens(k + 2).IsSymbol("*") Then
                source = Unbracket(tokens(k).Value)
                length = 3
            Else
                Return
            End If
            Dim target As String = Unbracket(tokens(2).Value)
            Dim targetColumns As List(Of String) = ColumnNames(con, target)
            Dim common As New List(Of String)
            For Each c As String In ColumnNames(con, source)
                Dim match As String = targetColumns.Find(Function(x) String.Equals(x, c, StringComparison.OrdinalIgnoreCase))
                If match IsNot Nothing Then common.Add(match)
            Next
            tokens.RemoveRange(k, length)
            tokens.Insert(k, New Token(TokenKind.Word, String.Join(", ", common.Select(Function(c) "[" & source & "].[" & c & "]"))))
            tokens.Insert(3, New Token(TokenKind.Word, "(" & String.Join(", ", common.Select(Function(c) "[" & c & "]")) & ")"))
        End Sub

        Friend Function Unbracket(ByVal name As String) As String
            If name.StartsWith("[") AndAlso name.EndsWith("]") Then Return name.Substring(1, name.Length - 2)
            Return name
        End Function

        ''' <summary>The columns of a table or saved query, in order.</summary>
        Public Function ColumnNames(ByVal con As SqliteConnection, ByVal table As String) As List(Of String)
            Dim names As New List(Of String)
            Using cmd As New SqliteCommand("PRAGMA table_info([" & table & "])", con)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(CStr(r("name")))
                    End While
                End Using
            End Using
            Return names
        End Function

        Private ReadOnly ExportPattern As New Regex("^\s*SELECT\s+\*\s+INTO\s+(\S+)\s+IN\s+""""\s+\[dBASE IV;\s*DATABASE=(.*?);\]\s+FROM\s+(\S+?)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>
        ''' Runs "SELECT * INTO name IN "" [dBASE IV; DATABASE=folder;] FROM query", which writes the
        ''' query's rows to folder\name.dbf. False when the statement is of another form.
        ''' </summary>
        Friend Function TryExport(ByVal sql As String, ByVal con As SqliteConnection, ByRef rows As Integer) As Boolean
            Dim m As Match = ExportPattern.Match(sql)
            If Not m.Success Then Return False
            Dim file As String = Path.Combine(LocalPath(m.Groups(2).Value), m.Groups(1).Value & ".dbf")
            If IO.File.Exists(file) Then Throw New IOException("Table '" & m.Groups(1).Value & "' already exists.")
            Using cmd As New SqliteCommand("SELECT * FROM [" & Unbracket(m.Groups(3).Value) & "]", con)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    rows = DBase.Write(file, r)
                End Using
            End Using
            Return True
        End Function

#End Region

#Region "Values"

        ''' <summary>A value as Jet turns it into text: whole numbers without a decimal part.</summary>
        Friend Function AsText(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            ' Doubles keep every digit needed to round-trip, so 0.1 + 0.2 gives
            ' "0.30000000000000004". Jet's text conversion shows at most 15 significant digits,
            ' giving "0.3".
            If TypeOf value Is Double Then Return CDbl(value).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), "-1", "0")
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Friend Function IsNull(ByVal value As Object) As Boolean
            Return value Is Nothing OrElse TypeOf value Is DBNull
        End Function

#End Region

    End Module

    <SqliteFunction(Name:="JET_CAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class JetConcatenate
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            Dim sb As New StringBuilder
            Dim any As Boolean = False
            For Each a As Object In args
                If Not IsNull(a) Then
                    any = True
                    sb.Append(AsText(a))
                End If
            Next
            If any Then Return sb.ToString()
            Return DBNull.Value
        End Function
    End Class

    <SqliteFunction(Name:="JET_LEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Left(AsText(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JET_RIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetRight
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Right(AsText(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JET_MID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class JetMid
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            If args.Length > 2 Then Return Microsoft.VisualBasic.Mid(AsText(args(0)), CInt(args(1)), CInt(args(2)))
            Return Microsoft.VisualBasic.Mid(AsText(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JET_LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            Return AsText(args(0)).Length
        End Function
    End Class

    <SqliteFunction(Name:="JET_INSTR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class JetInStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If args.Length = 3 Then
                If IsNull(args(1)) OrElse IsNull(args(2)) Then Return DBNull.Value
                Return InStr(CInt(args(0)), AsText(args(1)), AsText(args(2)), CompareMethod.Text)
            End If
            If IsNull(args(0)) OrElse IsNull(args(1)) Then Return DBNull.Value
            Return InStr(AsText(args(0)), AsText(args(1)), CompareMethod.Text)
        End Function
    End Class

    <SqliteFunction(Name:="JET_CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetCInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Throw New InvalidCastException("Invalid use of Null")
            ' VB's CInt gives a 32-bit Integer, so 40000 passes here. Jet's CInt gives a 16-bit
            ' integer and raises an overflow error past 32767.
            Return CInt(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="JET_STR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            Return Str(Val(AsText(args(0))))
        End Function
    End Class

    <SqliteFunction(Name:="JET_TRIM", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class JetTrim
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args As Object()) As Object
            If IsNull(args(0)) Then Return DBNull.Value
            Return AsText(args(0)).Trim(" "c)
        End Function
    End Class

End Namespace
