' Holds a description of source fields, field mappings and table joins, and renders them as SQL
' fragments and comma-separated text. Callers construct it, then fill three lists through
' addSrcField, addMatchField and addLinkField; every string builder walks its list in insertion
' order. getCreateTableCommand and getSrcValueLine share one type mapping, and both depend on the
' date format given at construction. getSrcFieldHeader quotes every source field name. The list
' getters return the internal lists themselves, so changes made through them show up in later
' output.
Imports System.Collections.Generic

Public Class DataSchema
  Private _noSrcFields As Integer
  Private _dateFormat As String
  Private _filter As String
  Private _coordMultiplier As Integer
  Public Structure srcField
    Public fieldName As String
    Public fieldType As String
    Public fieldLen As Integer

    ''' <summary>
    ''' fieldLen is read only by getCreateTableCommand, and only for System.String fields, where it
    ''' becomes the VARCHAR length.
    ''' </summary>
    Public Sub New(ByVal _fieldName As String,
                   ByVal _fieldType As String,
                   Optional ByVal _fieldLen As Integer = -1)
      fieldName = _fieldName
      fieldType = _fieldType
      fieldLen = _fieldLen
    End Sub
  End Structure
  Private _srcFieldList As List(Of srcField)

  Public Structure matchFields
    Public srcRecType As Integer
    Public srcFieldName As String
    Public outFieldName As String
    ''' <summary>
    ''' This constructor leaves srcRecType at the structure default of 0, so
    ''' getMatchedSrcFieldList_ByRecType prefixes such fields with tmpInput0.
    ''' </summary>
    Public Sub New(ByVal _srcFieldName As String, ByVal _outFieldName As String)
      srcFieldName = _srcFieldName
      outFieldName = _outFieldName
    End Sub
    Public Sub New(ByVal _srcRecType As Integer,
                   ByVal _srcFieldName As String,
                   ByVal _outFieldName As String)
      srcRecType = _srcRecType
      srcFieldName = _srcFieldName
      outFieldName = _outFieldName
    End Sub
  End Structure
  Private _matchedFieldList As List(Of matchFields)

  Public Structure linkFields
    Public mainTable As String
    Public mainField As String
    Public linkTable As String
    Public linkField As String
    Public linkType As String
    Public Sub New(ByVal _mainTable As String,
                   ByVal _mainField As String,
                   ByVal _linkTable As String,
                   ByVal _linkField As String,
                   ByVal _linkType As String)
      mainTable = _mainTable
      mainField = _mainField
      linkTable = _linkTable
      linkField = _linkField
      linkType = _linkType
    End Sub
  End Structure
  Private _linkedFieldList As List(Of linkFields)

  ''' <summary>
  ''' noFields is stored as given and is not compared with the number of addSrcField calls; _filter
  ''' stays Nothing until setFilter is called.
  ''' </summary>
  Public Sub New(ByVal noFields As Integer,
                 ByVal dateFormat As String,
                 ByVal coordMultiplier As Integer)
    _noSrcFields = noFields
    _dateFormat = dateFormat
    _coordMultiplier = coordMultiplier
    _srcFieldList = New List(Of srcField)
    _matchedFieldList = New List(Of matchFields)
    _linkedFieldList = New List(Of linkFields)
  End Sub

  Public Sub addLinkField(ByVal mainTable As String, ByVal mainField As String,
                          ByVal linkTable As String, ByVal linkField As String,
                          Optional ByVal linkType As String = "INNER")
    Dim newLF As New linkFields(mainTable, mainField,
                                linkTable, linkField, linkType)
    _linkedFieldList.Add(newLF)
  End Sub

  Public Sub addMatchField(ByVal srcFldName As String, ByVal outFldName As String)
    Dim newMF As New matchFields(srcFldName, outFldName)
    _matchedFieldList.Add(newMF)
  End Sub
  Public Sub addMatchField(ByVal srcRecType As Integer,
                           ByVal srcFldName As String, ByVal outFldName As String)
    Dim newMF As New matchFields(srcRecType, srcFldName, outFldName)
    _matchedFieldList.Add(newMF)
  End Sub

  Public Sub addSrcField(ByVal fldName As String,
                         ByVal fldType As String,
                         Optional ByVal fldLen As Integer = -1)
    Dim newSF As New srcField(fldName, fldType, fldLen)
    _srcFieldList.Add(newSF)
  End Sub

  Public Function getCoordMultiplier() As Integer
    Return _coordMultiplier
  End Function
  Public Function getCreateTableCommand(ByVal tableName As String) As String
    Dim newCreateTableCmd As String
    Dim fieldList As String = ""
    For Each currField As srcField In _srcFieldList
      ' Any fieldType other than these five strings matches no case and produces no column.
      Select Case currField.fieldType
        Case "System.Integer"
          ' Names ending in UPRN, or exactly USRN, become 30-character text instead of LONG.
          If currField.fieldName Like "*UPRN" Or
             currField.fieldName = "USRN" Then
            fieldList &= "[" & currField.fieldName & "] VARCHAR(30),"
          Else
            fieldList &= "[" & currField.fieldName & "] LONG,"
          End If
        Case "System.Double"
          fieldList &= "[" & currField.fieldName & "] DOUBLE,"
        Case "System.Boolean"
          fieldList &= "[" & currField.fieldName & "] LOGICAL,"
        Case "System.Date"
          ' Only the exact string "YYYY-MM-DD" gives a DATE column; any other format stores dates
          ' as 10-character text.
          If _dateFormat = "YYYY-MM-DD" Then
            fieldList &= "[" & currField.fieldName & "] DATE,"
          Else
            fieldList &= "[" & currField.fieldName & "] VARCHAR(10),"
          End If
        Case "System.String"
          fieldList &= "[" & currField.fieldName &
                       "] VARCHAR(" & currField.fieldLen & "),"
      End Select
    Next
    ' Every field entry ends in a comma, and this final column closes the list. With no source
    ' fields, the table still gets this one column.
    fieldList &= "[DataType] VARCHAR(20)"
    newCreateTableCmd = "Create Table " & tableName & " (" & fieldList & ")"

    Return newCreateTableCmd
  End Function
  Public Function getDateFormat() As String
    Return _dateFormat
  End Function
  Public Function getFilter() As String
    Return _filter
  End Function
  Public Function getLinkedFields() As List(Of linkFields)
    Return _linkedFieldList
  End Function
  Public Function getLinkedTableNames() As String
    Dim tableList As String = ""
    For Each currTable As linkFields In _linkedFieldList
      ' Example: main table A, field id, link table B, field id, type INNER gives "A INNER JOIN B
      ' ON A.id = B.id".
      Dim newTable As String = currTable.mainTable &
                               " " & currTable.linkType & " JOIN " & currTable.linkTable &
                               " ON " & currTable.mainTable & "." & currTable.mainField &
                               " = " & currTable.linkTable & "." & currTable.linkField
      If tableList = "" Then
        tableList = newTable
      Else
        ' Every "mainTable " in the text so far is replaced by the bracketed new join. For
        ' example, adding A.x LEFT JOIN C.x to the example above gives "(A LEFT JOIN C ON A.x =
        ' C.x) INNER JOIN B ON A.id = B.id". "A.id" is left alone because a dot follows it. If
        ' mainTable is never followed by a space, the link is not added.
        tableList = tableList.Replace(currTable.mainTable & " ",
                                      "(" & newTable & ") ")
      End If
    Next
    Return tableList
  End Function
  Public Function getMatchedFields() As List(Of matchFields)
    Return _matchedFieldList
  End Function
  Public Function getMatchedSrcFieldList(Optional ByVal strTable As String = "") As String
    Dim fieldList As String = ""
    For Each matchFld As matchFields In _matchedFieldList
      ' With a table name, each field becomes "table.field"; with the default "", names are used
      ' bare.
      If strTable <> "" Then
        fieldList &= strTable & "."
      End If
      fieldList &= matchFld.srcFieldName & ","
    Next
    ' This drops the trailing comma. With an empty list, Substring(0, -1) throws
    ' ArgumentOutOfRangeException, and the same holds for the other list builders below.
    fieldList = fieldList.Substring(0, fieldList.Length - 1)
    Return fieldList
  End Function
  Public Function getMatchedSrcFieldList_ByRecType() As String
    Dim fieldList As String = ""
    For Each matchFld As matchFields In _matchedFieldList
      ' "#" marks where the record-type table goes, and every occurrence is replaced. With
      ' srcRecType 2, "#X & #Y" becomes "tmpInput2.X & tmpInput2.Y", while a plain "X" becomes
      ' "tmpInput2.X".
      If matchFld.srcFieldName.Contains("#") Then
        fieldList &= matchFld.srcFieldName.Replace("#", "tmpInput" &
                         matchFld.srcRecType & ".") & ","
      Else
        fieldList &= "tmpInput" & matchFld.srcRecType & "."
        fieldList &= matchFld.srcFieldName & ","
      End If
    Next
    fieldList = fieldList.Substring(0, fieldList.Length - 1)
    Return fieldList
  End Function
  ''' <summary>
  ''' Output names come out in the same order as the source names from the two methods above, so the
  ''' two lists match by position.
  ''' </summary>
  Public Function getMatchedOutFieldList() As String
    Dim fieldList As String = ""
    For Each matchFld As matchFields In _matchedFieldList
      fieldList &= matchFld.outFieldName & ","
    Next
    fieldList = fieldList.Substring(0, fieldList.Length - 1)
    Return fieldList
  End Function
  Public Function getNoSrcFields() As Integer
    Return _noSrcFields
  End Function
  Public Function getSrcFieldHeader() As String
    Dim fieldList As String = ""
    For Each currField As srcField In _srcFieldList
      ' Character 34 is the double quote, so each name is written as "name".
      fieldList &= Convert.ToChar(34) & currField.fieldName &
                   Convert.ToChar(34) & ","
    Next
    fieldList = fieldList.Substring(0, fieldList.Length - 1)
    Return fieldList
  End Function
  Public Function getSrcFields() As List(Of srcField)
    Return _srcFieldList
  End Function
  ''' <summary>
  ''' Builds one sample value per field, using the same type and name rules as
  ''' getCreateTableCommand.
  ''' </summary>
  Public Function getSrcValueLine() As String
    Dim fieldList As String = ""
    For Each currField As srcField In _srcFieldList
      Select Case currField.fieldType
        Case "System.Integer"
          If currField.fieldName Like "*UPRN" Or
             currField.fieldName = "USRN" Then
            ' Quoted text matches the VARCHAR(30) column given to UPRN and USRN fields.
            fieldList &= Convert.ToChar(34) & "X" &
                         Convert.ToChar(34) & ","
          Else
            fieldList &= "1,"
          End If
        Case "System.Double"
          fieldList &= "9999.99,"
        Case "System.Boolean"
          fieldList &= "1,"
        Case "System.Date"
          ' The sample date follows the column choice: a dashed literal for DATE, an 8-digit
          ' string for the 10-character text column.
          If _dateFormat = "YYYY-MM-DD" Then
            fieldList &= "2000-01-01,"
          Else
            fieldList &= "20000101,"
          End If
        Case "System.String"
          fieldList &= Convert.ToChar(34) & "X" &
                       Convert.ToChar(34) & ","
      End Select
    Next
    fieldList = fieldList.Substring(0, fieldList.Length - 1)

    Return fieldList
  End Function

  ''' <summary>
  ''' The filter is only stored here and returned by getFilter; nothing in this class applies it.
  ''' </summary>
  Public Sub setFilter(ByVal filter As String)
    _filter = filter
  End Sub
End Class
