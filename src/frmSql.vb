''' <summary>
''' The SQL link dialog. The public fields fill it when it loads; Saida is -1 when it is left
''' with Sair (or closed) and 1 when it is confirmed.
''' </summary>
Public Class frmSql
    Public sServidor As String = String.Empty
    Public sUser As String = String.Empty
    Public sPassword As String = String.Empty
    Public sBaseDados As String = String.Empty
    Public Saida As Integer = -1

    Private Sub frmSql_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cb_Servidor.Text = sServidor
        cb_BaseDeDados.Text = sBaseDados
        campo_username.Text = sUser
        campo_password.Text = sPassword
    End Sub

    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        Saida = 1
        Me.Close()
    End Sub

    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        Saida = -1
        Me.Close()
    End Sub
End Class
