Imports valdeRio.AFFunctions

''' <summary>AFFunctions, the data layer both programs share, against the shipped schema.</summary>
Public Class AFFunctionsTests

    <Fact>
    Public Sub CountsRecordsByDataTypeAndStreets()
        ' A fresh database has no address rows, so even the unfiltered count is 0.
        TestDatabase.Fresh()
        Assert.Equal(0L, countDBRecords("", "", False))

        IndexedDatabase.Fresh()
        ' The indexed database holds three rows, all of DataType ADDRESS. "ALL DATATYPES" is
        ' expected to match none of them, and the third argument narrows the count to one.
        Assert.Equal(3L, countDBRecords("", "", False))
        Assert.Equal(3L, countDBRecords("", "ADDRESS", False))
        Assert.Equal(0L, countDBRecords("", "ALL DATATYPES", False))
        Assert.Equal(1L, countDBRecords("", "ADDRESS", True))
        Assert.Equal(0L, countDBRecords("", "PARKS", False))
    End Sub

    <Fact>
    Public Sub CountsHitsForAWordAndAWildcard()
        IndexedDatabase.Fresh()

        Assert.Equal(2L, countHits("HIGH"))
        ' A trailing % acts as a wildcard and gives more hits than the single word HIGH.
        Assert.Equal(5L, countHits("L%"))
        Assert.Equal(0L, countHits("NOWHERE"))
    End Sub

    <Fact>
    Public Sub ListsDataTypesForEachCaller()
        TestDatabase.Fresh()
        ' With an empty CustomDBsDefinition, the last flag decides whether the list is empty or
        ' holds one blank entry.
        Assert.Empty(getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, True, "", ""))
        Assert.Equal({""}, getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, False, "", ""))

        IndexedDatabase.Fresh()
        TestDatabase.Execute("INSERT INTO CustomDBsDefinition (DataType, TableName) VALUES (?, ?)", "PARKS", "Parks")

        ' Once a definition exists, the two flags choose the first entry: "ALL DATATYPES", a
        ' blank, or nothing (with ADDRESS also left out).
        Assert.Equal({"ALL DATATYPES", "ADDRESS", "PARKS"}, getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, True, "", ""))
        Assert.Equal({"", "ADDRESS", "PARKS"}, getFilteredList(False, "CustomDBsDefinition", "DataType", "", True, False, "", ""))
        Assert.Equal({"PARKS"}, getFilteredList(False, "CustomDBsDefinition", "DataType", "", False, True, "", ""))
    End Sub

    <Fact>
    Public Sub DeletesRowsOrSaysWhyNot()
        IndexedDatabase.Fresh()

        Assert.Equal("Success", deleteFromTable("AddressPoint", "DataType = ""ADDRESS"" AND End_Easting Is Null", ""))
        Assert.Equal(1L, countDBRecords("", "", False))
        ' An empty condition deletes every row. The fourth argument is "DISTINCTROW", and the
        ' delete still succeeds.
        Assert.Equal("Success", deleteFromTable("AddressPointLUT", "", "DISTINCTROW"))
        Assert.Equal(0L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM AddressPointLUT")))

        Dim failed As String = deleteFromTable("NoSuchTable", "", "")
        ' A failure is returned as text rather than thrown. The text starts with a number and a
        ' dash and names the table. The shared connection must still be closed afterwards.
        Assert.Matches("^\d+-(.|\s)*NoSuchTable", failed)
        Assert.Equal(ConnectionState.Closed, dbCon.State)
    End Sub

    <Fact>
    Public Sub DropsATableAndToleratesAMissingOne()
        TestDatabase.Fresh()
        TestDatabase.Execute("Create Table Temp ([UPRN] VARCHAR(30), [X] DOUBLE)")

        Assert.True(dropTable("Temp"))
        ' A second drop of the same table returns False instead of throwing.
        Assert.False(dropTable("Temp"))
    End Sub

    <Fact>
    Public Sub CompactionKeepsTheRows()
        Dim path As String = IndexedDatabase.Fresh()
        Dim temp As String = path & ".tmp"

        compactDatabase(path, temp)

        ' Compaction leaves no temporary file behind, and both tables keep their row counts (3 and
        ' 17).
        Assert.False(IO.File.Exists(temp))
        Assert.Equal(3L, countDBRecords("", "", False))
        Assert.Equal(17L, CLng(TestDatabase.Scalar("SELECT Count(*) FROM AddressPointLUT")))
    End Sub

    <Fact>
    Public Sub TextHelpersOnTheirCallersInputs()
        ' Import: a CSV line with a quoted comma and an empty field.
        Assert.Equal({"1", """A, B""", "", "ADDRESS"}, splitString("1,""A, B"",,ADDRESS", ",", Chr(34)))
        ' Search and indexing: words of a cleaned text, with a double space giving an empty word.
        Assert.Equal("HIGH", Extract("12 HIGH  ST", " ", 2))
        ' Fields are counted from 1. The two spaces after HIGH enclose an empty third field.
        Assert.Equal("", Extract("12 HIGH  ST", " ", 3))
        Assert.Equal("ST", Extract("12 HIGH  ST", " ", 4))
        ' Asking past the last field gives an empty string, not an error.
        Assert.Equal("", Extract("12", " ", 2))
        Assert.Equal(3, countOccurrence("12 HIGH  ST", " "))
        ' The search string may be longer than one character; the double space counts once.
        Assert.Equal(1, countOccurrence("12 HIGH  ST", "  "))
        Assert.Equal(1, countOccurrence("*.csv", "*."))
        Assert.Equal(0, countOccurrence("", " "))
    End Sub

End Class
