' Part of the Jet stand-in: Jet's dBASE IV export ("SELECT * INTO t IN "" [dBASE IV; ...]"),
' which writes a query's rows to a .dbf file. Numbers become N fields, everything else C fields.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.Jet

    Friend Module DBase

        Friend Function Write(ByVal file As String, ByVal r As SqliteDataReader) As Integer
            Dim rows As New List(Of Object())
            While r.Read()
                Dim row(r.FieldCount - 1) As Object
                r.GetValues(row)
                rows.Add(row)
            End While

            Dim count As Integer = r.FieldCount
            Dim names(count - 1) As String
            Dim numeric(count - 1) As Boolean
            Dim widths(count - 1) As Integer
            Dim decimals(count - 1) As Integer
            For i As Integer = 0 To count - 1
                names(i) = Left(r.GetName(i).ToUpperInvariant(), 10)
                ' Dates, Yes/No values and memo text all go into C fields here, and text over 254
                ' characters is cut. Jet's dBASE IV export writes such columns as D, L and M
                ' fields.
                numeric(i) = rows.Count > 0 AndAlso rows.All(Function(row) IsNull(row(i)) OrElse TypeOf row(i) Is Long OrElse TypeOf row(i) Is Integer OrElse TypeOf row(i) Is Double)
                If numeric(i) Then
                    decimals(i) = If(rows.Any(Function(row) TypeOf row(i) Is Double AndAlso CDbl(row(i)) <> Math.Floor(CDbl(row(i)))), 3, 0)
                    widths(i) = 19
                Else
                    widths(i) = Math.Max(1, Math.Min(254, If(rows.Count = 0, 1, rows.Max(Function(row) AsText(row(i)).Length))))
                End If
            Next

            Dim recordLength As Integer = 1 + widths.Sum()
            Dim headerLength As Integer = 32 + 32 * count + 1
            Using w As New BinaryWriter(IO.File.Create(file), Encoding.ASCII)
                Dim today As Date = Date.Today
                w.Write(CByte(3))
                w.Write(CByte(today.Year - 1900))
                w.Write(CByte(today.Month))
                w.Write(CByte(today.Day))
                w.Write(rows.Count)
                w.Write(CShort(headerLength))
                w.Write(CShort(recordLength))
                w.Write(New Byte(19) {})
                For i As Integer = 0 To count - 1
                    Dim name(10) As Byte
                    Encoding.ASCII.GetBytes(names(i), 0, names(i).Length, name, 0)
                    w.Write(name)
                    w.Write(CByte(AscW(If(numeric(i), "N"c, "C"c))))
                    w.Write(New Byte(3) {})
                    w.Write(CByte(widths(i)))
                    w.Write(CByte(decimals(i)))
                    w.Write(New Byte(13) {})
                Next
                w.Write(CByte(&HD))
                For Each row As Object() In rows
                    w.Write(CByte(AscW(" "c)))
                    For i As Integer = 0 To count - 1
                        Dim text As String
                        If IsNull(row(i)) Then
                            text = New String(" "c, widths(i))
                        ElseIf numeric(i) Then
                            text = Convert.ToDouble(row(i)).ToString("F" & decimals(i), CultureInfo.InvariantCulture).PadLeft(widths(i))
                        Else
                            text = Left(AsText(row(i)), widths(i)).PadRight(widths(i))
                        End If
                        w.Write(Encoding.ASCII.GetBytes(text))
                    Next
                Next
                w.Write(CByte(&H1A))
            End Using
            Return rows.Count
        End Function

    End Module

End Namespace
