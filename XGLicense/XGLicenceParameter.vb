''' <summary>
''' Holds one licence option as a titled list of allowed values plus the index of the chosen one.
''' Values come from a list, from a comma-separated string with empty entries dropped, or from the
''' parameterless default of a single "NOT DEFINED" entry. SetSelectedValue finds a value's position
''' and SelectedValue reads it back. The index starts at 0, so the first value counts as chosen
''' until another is set.
''' </summary>
Public Class XGLicenceParameter

    Private _selectedIndex As Integer = 0
    Private _title As String = "Parameter"
    Private _values As New List(Of String)

    Public Sub New()
        Values.Add(XGLicenceData.NotDefinedText)
    End Sub

    Public Sub New(ByVal title As String)
        Me.Title = title
    End Sub

    Public Sub New(ByVal title As String, ByVal values As List(Of String))
        Me.New(title)
        Me.Values = values
    End Sub

    Public Sub New(ByVal title As String, ByVal valuesCSV As String)
        Me.New(title)

        Dim csvValues() As String = valuesCSV.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

        For Each v In csvValues
            Values.Add(v)
        Next
    End Sub


    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Public Property Values() As List(Of String)
        Get
            Return _values
        End Get
        Set(ByVal value As List(Of String))
            _values = value
        End Set
    End Property


    Public Property SelectedIndex() As Integer
        Get
            Return _selectedIndex
        End Get
        Set(ByVal value As Integer)
            _selectedIndex = value
        End Set
    End Property

    Public ReadOnly Property SelectedValue() As String
        Get
            Return Values(SelectedIndex)
        End Get
    End Property

    Public Sub SetSelectedValue(ByVal value As String)
        ' A value not in the list gives -1, and the next read of SelectedValue then throws
        ' ArgumentOutOfRangeException.
        SelectedIndex = Values.IndexOf(value)
    End Sub





End Class
