''' <summary>
''' Asks where a report goes. saida takes the numbers of Cristal2013.TipoDestino: 1 screen,
''' 2 printer, 3 PDF, 4 Excel, 5 Word; -1 when it is left without a choice.
''' </summary>
Public Class frmDestino
    Public saida As Integer = -1

    Private Sub bt_Ecran_Click(sender As Object, e As EventArgs) Handles bt_Ecran.Click
        saida = 1
        Me.Close()
    End Sub

    Private Sub bt_Impressora_Click(sender As Object, e As EventArgs) Handles bt_Impressora.Click
        saida = 2
        Me.Close()
    End Sub

    Private Sub bt_Pdf_Click(sender As Object, e As EventArgs) Handles bt_Pdf.Click
        saida = 3
        Me.Close()
    End Sub

    Private Sub bt_Excel_Click(sender As Object, e As EventArgs) Handles bt_Excel.Click
        saida = 4
        Me.Close()
    End Sub

    Private Sub bt_Word_Click(sender As Object, e As EventArgs) Handles bt_Word.Click
        saida = 5
        Me.Close()
    End Sub

    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        saida = -1
        Me.Close()
    End Sub
End Class
