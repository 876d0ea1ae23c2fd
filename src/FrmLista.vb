''' <summary>
''' The pick list that Lista shows. A row is picked with a double click or Enter, which close the
''' form; Escape closes it too. Lista reads the grid's current record afterwards.
''' </summary>
Public Class FrmLista

    ''' <summary>
    ''' Called once the data is set: the grid takes the keyboard, so the list is ready to pick from.
    ''' </summary>
    Public Sub Lista_Act()
        ListaGrid.AutoResizeColumns()
        Me.ActiveControl = ListaGrid
    End Sub

    Private Sub ListaGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles ListaGrid.CellDoubleClick
        Me.Close()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If keyData = Keys.Enter OrElse keyData = Keys.Escape Then
            Me.Close()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
