''' <summary>
''' Displays a caller-supplied hints table in a grid: the constructor stores it, Load binds it to
''' the grid, and OK closes with an OK result.
''' </summary>
Public Class dlgHints


    Private _hints As DataTable

    Public Sub New(ByVal hints As DataTable)
        Me._hints = hints
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub dlgHints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.dgvHints.DataSource = Me._hints

    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Set before closing so ShowDialog returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
