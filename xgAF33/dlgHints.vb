Public Class dlgHints


    Private _p1 As DataTable

    Public Sub New(ByVal p1 As DataTable)
        Me._p1 = p1
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub dlgHints_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Bound here, after InitializeComponent creates the grid; column headers are hidden, so
        ' table column names never show.
        Me.dgvHints.DataSource = Me._p1

    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
