' Imports a delimited address file into one temporary table per record type, then copies mapped
' fields from those tables into EmptyAddressPoint. setNLPGRecTypes must run first: it picks the
' record types from the dataset, header version and format, builds a schema for each type and
' recreates the tables. ProcessNLPGFile then loads each type, and extractNLPGRecords copies the
' rows and drops the tables. recTypes, recSchemas and strNPLGVersion are the state these calls
' share.
Imports AF = valdeRio.AFFunctions

Module NLPG

    Public strNPLGVersion As String
    ''' <summary>
    ''' recSchemas is built in this order, so extractNLPGRecords can read recSchemas(0) as type 11,
    ''' or as type 28 for RM.
    ''' </summary>
    Private recTypes() As Integer
    Private recSchemas As List(Of recSchema)
    Public Structure recSchema
        Public recType As Integer
        Public schema As DataSchema
        Public Sub New(ByVal _recType As Integer)
            recType = _recType
        End Sub
    End Structure
    ''' <summary>
    ''' intNoSteps is set to the number of record types, which matches the one progress step
    ''' ProcessNLPGFile takes per type.
    ''' </summary>
    Public Function setNLPGRecTypes(ByVal strDataset As String, ByVal strFolderPath As String, ByVal strFileName As String, _
                            ByVal strABFormat As String, ByRef intNoSteps As Integer) As Boolean

        ' AddressBase Premium skips the header read, so strNPLGVersion keeps any value it already
        ' had.
        If strDataset <> "AddressBase Premium" Then strNPLGVersion = checkNPLGVersion(strFolderPath & "\" & strFileName)

        If strDataset = "NLPG" Then
            ' strDataset changes only locally here, to the name passed to getSchema below.
            If strNPLGVersion = "7.3" Or strNPLGVersion = "7.3.3.1" Then
                strDataset = "NLPG 7.3"
                recTypes = New Integer() {11, 15, 21, 24}
                intNoSteps = 4
            Else
                strDataset = "NLPG 6.3"
                ' Any other version is read as 6.3, and the later steps name its schemas by it.
                strNPLGVersion = "6.3"
                recTypes = New Integer() {11, 21, 24}
                intNoSteps = 3
            End If

        ElseIf strABFormat = "RM" Then
            recTypes = New Integer() {28}
            intNoSteps = 1

        Else
            recTypes = New Integer() {11, 15, 21, 24, 31}
            intNoSteps = 5
        End If

        recSchemas = New List(Of recSchema)

        For Each recType As Integer In recTypes
            Dim rS As New recSchema(recType)
            rS.schema = PredefinedSchemas.getSchema(strDataset, recType)
            recSchemas.Add(rS)
        Next

        ' Tables from an earlier run are dropped before being created again; drop results are not
        ' checked.
        Call dropTempTables()
        setNLPGRecTypes = createTempTables()

    End Function
    Public Function ProcessNLPGFile(ByVal strDataset As String, ByVal strFolderPath As String, ByVal strFileName As String) As Boolean

        With setupFrm
            .statusText.Text = "Importing from " & strFileName & "..."
            ' A message longer than 40 characters is cut to 37 plus "...", so a 50-character
            ' message shows as 40.
            If .statusText.Text.Length > 40 Then .statusText.Text = .statusText.Text.Substring(0, 37) & "..."
        End With

        Dim retValue As String, recType As Integer
        For Each recType In recTypes
            ' The same file is read once for each record type into that type's tmpInput table. The
            ' first False ends the import and leaves the tables loaded so far in place.
            retValue = CStr(loadCSVData(strFolderPath & "\" & strFileName, "tmpInput" & recType, recType))
            If Not CBool(retValue) Then Return False
            setupFrm.progBar.PerformStep()
            ' DoEvents lets the form repaint between loads.
            System.Windows.Forms.Application.DoEvents()
        Next
        Return True
    End Function
    Public Function extractNLPGRecords(ByVal strDataset As String, ByVal strLogStatus As String, ByVal strState As String, _
                                       ByVal strABFormat As String) As Boolean

        Dim gotSchema As Boolean
        Dim recSchema As recSchema
        Dim fieldList, linkedTableNames, filterCriteria As String

        If strDataset = "AddressBase Premium" And strABFormat = "RM" Then
            recSchema = recSchemas(0)
            filterCriteria = recSchema.schema.getMatchedSrcFieldList("")
            fieldList = recSchema.schema.getMatchedOutFieldList()
            gotSchema = copyTo("TmpInput28", "EmptyAddressPoint", filterCriteria, fieldList, "")

        Else

            ' This relies on the version stored by setNLPGRecTypes, giving "NLPG 6.3" or "NLPG
            ' 7.3".
            If strDataset = "NLPG" Then strDataset = strDataset & " " & strNPLGVersion

            Dim schema As DataSchema
            ' 6.3 copies tmpInput11 with no state filter. Other datasets use schema 1 across
            ' linked tables, and strState is inserted as-is into the IN list, for example "1,2".
            If strDataset = "NLPG 6.3" Then
                schema = recSchemas(0).schema
                filterCriteria = schema.getMatchedSrcFieldList("")
                fieldList = schema.getMatchedOutFieldList()
                gotSchema = copyTo("tmpInput11", "EmptyAddressPoint", filterCriteria, fieldList, "")
            Else
                'Get the State
                schema = PredefinedSchemas.getSchema(strDataset, 1)
                filterCriteria = schema.getMatchedSrcFieldList_ByRecType()
                linkedTableNames = schema.getLinkedTableNames()
                fieldList = schema.getMatchedOutFieldList()
                gotSchema = copyTo(linkedTableNames, "EmptyAddressPoint", filterCriteria, fieldList, "tmpInput11.STATE IN (" & strState & ")")
            End If

            'Get the remaining records using a linking query
            If Not (gotSchema) Then Return False
            ' Schema 0 appends the linked rows whose tmpInput24.LOGICAL_STATUS is in strLogStatus.
            schema = PredefinedSchemas.getSchema(strDataset, 0)
            filterCriteria = schema.getMatchedSrcFieldList_ByRecType()
            linkedTableNames = schema.getLinkedTableNames()
            fieldList = schema.getMatchedOutFieldList()
            gotSchema = copyTo(linkedTableNames, "EmptyAddressPoint", filterCriteria, fieldList, "tmpInput24.LOGICAL_STATUS IN (" & strLogStatus & ")")

        End If

        'Drop Temp Tables
        If Not (gotSchema) Then Return False
        Call dropTempTables()

        'Return the result
        Return True

    End Function
    Private Function checkNPLGVersion(ByVal strFileName As String) As String
        Dim objSR As New IO.StreamReader(strFileName)
        Dim strHeader() As String
        ' The version is the eighth comma-separated header field with its quotes stripped. A
        ' header with fewer than eight fields throws here, after the file is closed.
        Try
            strHeader = objSR.ReadLine().Split(","c)
            checkNPLGVersion = strHeader(7).Replace("""", "")
        Finally
            objSR.Close()
        End Try
    End Function
    Private Function createTempTables() As Boolean
        Dim gotTable As Boolean
        For Each rS As recSchema In recSchemas
            ' Names are tmpInput plus the record type, for example tmpInput21, the same names used
            ' by the load and copy steps. The first failure returns False.
            gotTable = createTempTable(rS.schema, "tmpInput" & rS.recType)
            If Not (gotTable) Then Return False
        Next
        Return True
    End Function
    Private Sub dropTempTables()
        Dim recordDropped As Boolean, recType As Integer
        For Each recType In recTypes
            ' Each drop result is overwritten and never read.
            recordDropped = AF.dropTable("tmpInput" & recType)
        Next
    End Sub
End Module
