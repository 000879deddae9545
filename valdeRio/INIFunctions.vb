' Reads and writes INI settings for the application, either from the Windows profile through
' kernel32 calls or from two private files parsed with IniFileReader and IniFile. The private
' readers keep module-level state: setSysINILocation must name the system file, and readINIFile
' must name the schema file, before the getters or setters use them. Each getter reopens its file,
' reads one section, closes the reader and picks a key by case-insensitive match. The writers load
' the whole system file, change it in memory and save it back, reporting any exception as False.
Option Explicit On

Imports Gajatko.IniFiles

Public Module INIFunctions

    Public Declare Ansi Function GetProfileInt Lib "kernel32" Alias "GetProfileIntA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal nDefault As Integer _
    ) As Integer


    Public Declare Ansi Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer _
    ) As Integer


    Private Const MAX_SIZE As Integer = 255
    Private strSysINIFile As String
    Private sysINIReader As IniFileReader
    Private schemaReader As IniFileReader
    Private strSchemaINIFile As String
    ''' <summary>
    ''' Shared with iniKey, which List.Find calls with only the value, so it must be set just before
    ''' each Find.
    ''' </summary>
    Private keyToFind As String

    Public Function GetINIInt(ByVal strGroup As String, _
    ByVal strItem As String) As Integer

        ' 999 comes back when the key or section is missing from the Windows profile, so callers
        ' cannot tell it from a stored 999.
        Return GetProfileInt(strGroup, strItem, 999)

    End Function

    Public Function GetINIString(ByVal strGroup As String, _
    ByVal strItem As String) As String

        Dim buffer As String
        Dim copied As Integer
        ' The API copies into this preallocated buffer; its return value is the number of
        ' characters written, not counting the terminating null.
        buffer = New String(ControlChars.NullChar, MAX_SIZE)
        copied = GetProfileString(strGroup, strItem, "", _
            buffer, MAX_SIZE)

        If copied <= MAX_SIZE Then
            ' For example, a stored "abc" gives copied = 3, so the trailing nulls in the
            ' 255-character buffer are dropped.
            Return buffer.Substring(0, copied) 'remove extra blanks
        Else
            Return ""
        End If

    End Function

    Public Function GetPrivateINIInt(ByVal strGroup As String, _
        ByVal strItem As String, Optional ByVal strType As String = "SYS") As Integer

        Dim currentReader As IniFileReader
        Dim currentValues As List(Of IniFileValue)
        Dim iniValue As IniFileValue

        ' Any type other than "SYS" opens again the file that readINIFile last named, as SYS opens
        ' its file on every call, so values saved since the last read are seen.
        If strType <> "SYS" Then
            readINIFile(strSchemaINIFile, strType)
            currentReader = schemaReader
        Else
            readINIFile(strSysINIFile, strType)
            currentReader = sysINIReader
        End If

        ' Only the section named by strGroup is read; a missing key yields -1 below.
        currentReader.GotoSection(strGroup)
        currentValues = currentReader.ReadSectionValues
        ' The values are already in currentValues, so the reader can be closed before searching.
        currentReader.Close()


        keyToFind = strItem
        iniValue = currentValues.Find(AddressOf iniKey)

        If Not iniValue Is Nothing Then
            ' The stored text is converted to Integer on return, so a non-numeric value raises a
            ' conversion error instead of returning -1.
            Return iniValue.Value
        Else
            Return -1
        End If

    End Function

    Public Function GetPrivateINIString(ByVal strGroup As String, _
      ByVal strItem As String, Optional ByVal strType As String = "SYS") As String

        Dim currentReader As IniFileReader
        Dim currentValues As List(Of IniFileValue)
        Dim iniValue As IniFileValue

        If strType <> "SYS" Then
            readINIFile(strSchemaINIFile, strType)
            currentReader = schemaReader
        Else
            ' This library-wide setting stays in force for every later parse, including schema
            ' reads, once any SYS string has been read.
            IniFileSettings.AllowInlineComments = False
            readINIFile(strSysINIFile, strType)
            currentReader = sysINIReader
        End If

        currentReader.GotoSection(strGroup)
        currentValues = currentReader.ReadSectionValues
        currentReader.Close()

        keyToFind = strItem
        iniValue = currentValues.Find(AddressOf iniKey)

        If Not iniValue Is Nothing Then
            Return iniValue.Value
        Else
            ' An empty string means the key is absent; a key present with an empty value also
            ' returns an empty string.
            Return ""
        End If

    End Function

    Private Function iniKey(ByVal val As IniFileValue) As Boolean

        ' Both sides are upper-cased, so "Path", "PATH" and "path" all match.
        If val.Key.ToUpper = keyToFind.ToUpper Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub readINIFile(ByVal strFile As String, ByVal strType As String)

        ' For SYS the path is not remembered; callers pass strSysINIFile, which setSysINILocation
        ' sets. Other types store the path so later getters can reopen it.
        If strType = "SYS" Then
            sysINIReader = New IniFileReader(strFile)
        Else
            strSchemaINIFile = strFile
            schemaReader = New IniFileReader(strFile)
        End If

    End Sub

    Public Function setPrivateINIValue(ByVal strGroup As String, _
       ByVal strItem As String, ByVal strValue As String) As Boolean

        Try

            IniFileSettings.AllowInlineComments = False
            ' The whole file is parsed and rewritten by Save, so every other section round-trips
            ' through the library.
            Dim sysINI As IniFile = IniFile.FromFile(strSysINIFile)
            ' Indexing by group and key creates or overwrites the entry.
            sysINI(strGroup)(strItem) = strValue
            sysINI.Save(strSysINIFile)
            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Sub setSysINILocation(ByVal strFile As String)

        strSysINIFile = strFile

    End Sub

    Public Function updateINIStructure() As Boolean

        Try

            IniFileSettings.AllowInlineComments = False
            Dim sysINI As IniFile = IniFile.FromFile(strSysINIFile)
            'add missing values and remove deprecated:
            sysINI("NLPG DTF").DeleteKey("VERSION")
            sysINI.DeleteSection("NLPG RECORD 11")
            sysINI.DeleteSection("NLPG RECORD 21")
            sysINI.DeleteSection("NLPG RECORD 24")

            Dim strDb As String = sysINI("Setup")("DatabaseName").ToString()
            ' With a "{app}" prefix, the first 13 characters are replaced by the application
            ' folder: "{app}\AppData\addr.mdb" becomes that folder followed by "\addr.mdb". Values
            ' of 14 characters or fewer stay unchanged.
            If strDb.Length > 14 Then
                If strDb.Substring(0, 5) = "{app}" Then
                    strDb = strDb.Replace(strDb.Substring(0, 13), My.Application.Info.DirectoryPath)
                    sysINI("Setup")("DatabaseName") = strDb
                End If
            End If

            ' These three entries are written unconditionally, overwriting whatever values the
            ' file held.
            sysINI("NLPG DTF")("LPILogStatus") = "1,3"
            sysINI("NLPG DTF")("StreetState") = "2"
            sysINI("AddressBase")("Format") = "NLPG"

            ' Nothing reaches disk until this Save, so an exception in any earlier step leaves the
            ' file unchanged and returns False.
            sysINI.Save(strSysINIFile)
            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

End Module
