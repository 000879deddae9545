' Stand-in for Gajatko.IniFiles (an INI file library that no registry serves): a reader that
' returns one section's key/value pairs, and an editable file that keeps the lines it does not
' change (comments, order, blank lines) when saved.
Imports System.IO

Namespace Global.Gajatko.IniFiles

    Public NotInheritable Class IniFileSettings
        ''' <summary>When True, a ";" inside a value starts a comment and the value ends there.</summary>
        Public Shared AllowInlineComments As Boolean = True
    End Class

    Public Class IniFileValue
        Public Property Key As String
        Public Property Value As String

        ''' <summary>Parses "key=value"; Nothing for a line that is not a key line.</summary>
        Friend Shared Function FromLine(ByVal line As String) As IniFileValue
            Dim text As String = line.Trim()
            Dim eq As Integer = text.IndexOf("="c)
            If eq < 1 OrElse text.StartsWith(";") OrElse text.StartsWith("#") Then Return Nothing
            Dim value As String = text.Substring(eq + 1)
            If IniFileSettings.AllowInlineComments AndAlso value.IndexOf(";"c) >= 0 Then
                value = value.Substring(0, value.IndexOf(";"c))
            End If
            Return New IniFileValue With {.Key = text.Substring(0, eq).Trim(), .Value = value.Trim()}
        End Function

        Friend Shared Function SectionName(ByVal line As String) As String
            Dim text As String = line.Trim()
            If text.StartsWith("[") AndAlso text.EndsWith("]") Then Return text.Substring(1, text.Length - 2).Trim()
            Return Nothing
        End Function
    End Class

    Public Class IniFileReader

        Private ReadOnly _lines As String()
        Private _position As Integer = -1

        Public Sub New(ByVal path As String)
            _lines = File.ReadAllLines(path)
        End Sub

        Public Function GotoSection(ByVal name As String) As Boolean
            For i As Integer = 0 To _lines.Length - 1
                If String.Equals(IniFileValue.SectionName(_lines(i)), name, StringComparison.OrdinalIgnoreCase) Then
                    _position = i + 1
                    Return True
                End If
            Next
            _position = _lines.Length
            Return False
        End Function

        Public Function ReadSectionValues() As List(Of IniFileValue)
            Dim values As New List(Of IniFileValue)
            Dim i As Integer = Math.Max(_position, 0)
            While i < _lines.Length AndAlso IniFileValue.SectionName(_lines(i)) Is Nothing
                Dim value As IniFileValue = IniFileValue.FromLine(_lines(i))
                If value IsNot Nothing Then values.Add(value)
                i += 1
            End While
            _position = i
            Return values
        End Function

        Public Sub Close()
        End Sub

    End Class

    Public Class IniFileSection

        Friend ReadOnly Name As String
        Friend ReadOnly Lines As New List(Of String)

        Friend Sub New(ByVal sectionName As String)
            Name = sectionName
        End Sub

        Private Function FindKey(ByVal key As String) As Integer
            For i As Integer = 0 To Lines.Count - 1
                Dim value As IniFileValue = IniFileValue.FromLine(Lines(i))
                If value IsNot Nothing AndAlso String.Equals(value.Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>The key's value, or Nothing when the section has no such key.</summary>
        Default Public Property Item(ByVal key As String) As String
            Get
                Dim i As Integer = FindKey(key)
                If i < 0 Then Return Nothing
                Return IniFileValue.FromLine(Lines(i)).Value
            End Get
            Set(ByVal value As String)
                Dim i As Integer = FindKey(key)
                If i >= 0 Then
                    Lines(i) = IniFileValue.FromLine(Lines(i)).Key & "=" & value
                Else
                    Dim last As Integer = Lines.Count
                    While last > 0 AndAlso Lines(last - 1).Trim() = ""
                        last -= 1
                    End While
                    Lines.Insert(last, key & "=" & value)
                End If
            End Set
        End Property

        Public Sub DeleteKey(ByVal key As String)
            Dim i As Integer = FindKey(key)
            If i >= 0 Then Lines.RemoveAt(i)
        End Sub

    End Class

    Public Class IniFile

        Private ReadOnly _header As New List(Of String)
        Private ReadOnly _sections As New List(Of IniFileSection)

        Public Shared Function FromFile(ByVal path As String) As IniFile
            Dim ini As New IniFile
            Dim current As IniFileSection = Nothing
            For Each line As String In File.ReadAllLines(path)
                Dim name As String = IniFileValue.SectionName(line)
                If name IsNot Nothing Then
                    current = New IniFileSection(name)
                    ini._sections.Add(current)
                ElseIf current Is Nothing Then
                    ini._header.Add(line)
                Else
                    current.Lines.Add(line)
                End If
            Next
            Return ini
        End Function

        ''' <summary>The named section; a missing one is added.</summary>
        Default Public ReadOnly Property Item(ByVal sectionName As String) As IniFileSection
            Get
                For Each section As IniFileSection In _sections
                    If String.Equals(section.Name, sectionName, StringComparison.OrdinalIgnoreCase) Then Return section
                Next
                Dim added As New IniFileSection(sectionName)
                _sections.Add(added)
                Return added
            End Get
        End Property

        Public Sub DeleteSection(ByVal sectionName As String)
            _sections.RemoveAll(Function(s) String.Equals(s.Name, sectionName, StringComparison.OrdinalIgnoreCase))
        End Sub

        Public Sub Save(ByVal path As String)
            Dim output As New List(Of String)(_header)
            For Each section As IniFileSection In _sections
                output.Add("[" & section.Name & "]")
                output.AddRange(section.Lines)
            Next
            File.WriteAllLines(path, output)
        End Sub

    End Class

End Namespace
