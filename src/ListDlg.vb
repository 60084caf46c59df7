''' <summary>
''' A plain modal list of a table's rows, shared by HelpShow and ShowSourceDoc. Enter or a
''' double-click picks the current row and closes; Escape closes with no pick.
''' </summary>
Public Class ListDlg
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grid As New DataGridView
    Public PickedRow As DataRow

    Public Sub New(ByVal sTitle As String, ByVal dtList As DataTable)
        Me.Text = sTitle
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(640, 400)
        With Grid
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .DataSource = dtList
        End With
        Me.Controls.Add(Grid)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                PickRow()
                Return True
            Case Keys.Escape
                Me.Close()
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Grid.CellDoubleClick
        If e.RowIndex >= 0 Then PickRow()
    End Sub

    Private Sub PickRow()
        If Grid.CurrentRow IsNot Nothing Then PickedRow = CType(Grid.CurrentRow.DataBoundItem, DataRowView).Row
        Me.Close()
    End Sub

End Class
