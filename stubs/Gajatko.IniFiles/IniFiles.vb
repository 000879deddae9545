' Stand-in for Gajatko.IniFiles (an INI file library that no registry serves), handing on to the
' served ini-parser-netstandard: a reader that returns one section's key/value pairs, and an
' editable file that keeps its comments when saved.
Imports IniParser
Imports IniParser.Model
Imports IniParser.Parser

Namespace Global.Gajatko.IniFiles

    Public NotInheritable Class IniFileSettings
        ''' <summary>When True, a ";" inside a value starts a comment and the value ends there.</summary>
        Public Shared AllowInlineComments As Boolean = True

        Friend Shared Function Load(ByVal path As String) As IniData
            Dim parser As New IniDataParser()
            parser.Configuration.AssigmentSpacer = ""
            parser.Configuration.CaseInsensitive = True
            Return New FileIniDataParser(parser).ReadFile(path)
        End Function
    End Class

    Public Class IniFileValue
        Public Property Key As String
        Public Property Value As String
    End Class

    Public Class IniFileReader

        Private _data As IniData
        Private _section As String

        Public Sub New(ByVal path As String)
            _data = IniFileSettings.Load(path)
        End Sub

        Public Sub GotoSection(ByVal name As String)
            If _data Is Nothing Then Throw New ObjectDisposedException("IniFileReader")
            _section = name
        End Sub

        Public Function ReadSectionValues() As List(Of IniFileValue)
            Dim values As New List(Of IniFileValue)
            If _data.Sections.ContainsSection(_section) Then
                For Each k As KeyData In _data.Sections(_section)
                    Dim value As String = k.Value
                    If IniFileSettings.AllowInlineComments AndAlso value.IndexOf(";"c) >= 0 Then value = value.Substring(0, value.IndexOf(";"c)).Trim()
                    values.Add(New IniFileValue With {.Key = k.KeyName, .Value = value})
                Next
            End If
            Return values
        End Function

        ''' <summary>A closed reader reads no more.</summary>
        Public Sub Close()
            _data = Nothing
        End Sub

    End Class

    Public Class IniFileSection

        Private ReadOnly _keys As KeyDataCollection

        Friend Sub New(ByVal keys As KeyDataCollection)
            _keys = keys
        End Sub

        ''' <summary>The key's value, or Nothing when the section has no such key.</summary>
        Default Public Property Item(ByVal key As String) As String
            Get
                Return _keys(key)
            End Get
            Set(ByVal value As String)
                If Not _keys.ContainsKey(key) Then _keys.AddKey(key)
                _keys(key) = value
            End Set
        End Property

        Public Sub DeleteKey(ByVal key As String)
            _keys.RemoveKey(key)
        End Sub

    End Class

    Public Class IniFile

        Private _data As IniData

        Public Shared Function FromFile(ByVal path As String) As IniFile
            Return New IniFile With {._data = IniFileSettings.Load(path)}
        End Function

        ''' <summary>The named section; a missing one is added.</summary>
        Default Public ReadOnly Property Item(ByVal sectionName As String) As IniFileSection
            Get
                If Not _data.Sections.ContainsSection(sectionName) Then _data.Sections.AddSection(sectionName)
                Return New IniFileSection(_data.Sections(sectionName))
            End Get
        End Property

        Public Sub DeleteSection(ByVal sectionName As String)
            _data.Sections.RemoveSection(sectionName)
        End Sub

        Public Sub Save(ByVal path As String)
            IO.File.WriteAllText(path, _data.ToString())
        End Sub

    End Class

End Namespace
