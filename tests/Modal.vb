Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows (forms and message boxes) that code under test opens, so a test
''' does not block: a timer on the test's thread looks at the open forms while the modal loop
''' runs, records each message box's text and hands every window to the test's answer.
''' </summary>
Public Class Modal

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _answer As Func(Of Form, Boolean)
    Private ReadOnly _timer As New Timer With {.Interval = 100}
    Private ReadOnly _seen As New HashSet(Of Form)

    ''' <summary>answer gets each new modal window; it returns True once it has closed it.</summary>
    Public Sub New(Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        _answer = answer
        AddHandler _timer.Tick, AddressOf Tick
    End Sub

    Public Shared Function IsMessageBox(ByVal f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>Clicks the button of a window whose text (without "&amp;") is the given one.</summary>
    Public Shared Sub ClickButton(ByVal f As Form, ByVal text As String)
        Dim b As Button = AllControls(f).OfType(Of Button)().First(Function(x) x.Text.Replace("&", "") = text)
        b.PerformClick()
    End Sub

    ''' <summary>An answer that picks the file (or files) in an open or save dialog.</summary>
    Public Shared Function ChooseFile(ByVal path As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.GetType().Name <> "DialogForm" Then Return False
                   ' The file name box is the second plain combo box, after the file type list.
                   AllControls(f).Where(Function(c) c.GetType() = GetType(ComboBox)).ElementAt(1).Text = path
                   Dim b As Button = AllControls(f).OfType(Of Button)().First(Function(x) x.Text.Replace("&", "") = "Open" OrElse x.Text.Replace("&", "") = "Save")
                   b.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>Answers each window with the first answer that takes it.</summary>
    Public Shared Function Either(ByVal ParamArray answers As Func(Of Form, Boolean)()) As Func(Of Form, Boolean)
        Return Function(f) answers.Any(Function(a) a(f))
    End Function

    ''' <summary>An answer that clicks a button of the message box whose text starts with the given one.</summary>
    Public Shared Function Reply(ByVal startOfText As String, ByVal button As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not IsMessageBox(f) OrElse Not MessageText(f).StartsWith(startOfText) Then Return False
                   ClickButton(f, button)
                   Return True
               End Function
    End Function

    Public Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    ''' <summary>The text a message box shows.</summary>
    Public Shared Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return CStr(field.GetValue(f))
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse _seen.Contains(f) Then Continue For
            If IsMessageBox(f) AndAlso Not _seen.Contains(f) Then Messages.Add(MessageText(f))
            If _answer IsNot Nothing AndAlso _answer(f) Then
                _seen.Add(f)
            ElseIf IsMessageBox(f) Then
                _seen.Add(f)
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>Runs action with the modal windows it opens answered; returns the message texts.</summary>
    Public Function Run(ByVal action As Action) As List(Of String)
        _timer.Start()
        Try
            action()
        Finally
            _timer.Stop()
        End Try
        Return Messages
    End Function

End Class
