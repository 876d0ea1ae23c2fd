''' <summary>
''' Asks where a report goes. saida takes the numbers of Cristal2013.TipoDestino; -1 when it
''' is left without a choice.
''' </summary>
Public Class frmDestino
    ''' <summary>
    ''' Stays -1 unless a format button is pressed, so closing the window without a button reads as
    ''' no choice, the same as Sair.
    ''' </summary>
    Public saida As Integer = -1

    Private Sub bt_Ecran_Click(sender As Object, e As EventArgs) Handles bt_Ecran.Click
        saida = Cristal2013.TipoDestino.Ecran
        Me.Close()
    End Sub

    Private Sub bt_Impressora_Click(sender As Object, e As EventArgs) Handles bt_Impressora.Click
        saida = Cristal2013.TipoDestino.Impressora
        Me.Close()
    End Sub

    Private Sub bt_Pdf_Click(sender As Object, e As EventArgs) Handles bt_Pdf.Click
        saida = Cristal2013.TipoDestino.Pdf
        Me.Close()
    End Sub

    Private Sub bt_Excel_Click(sender As Object, e As EventArgs) Handles bt_Excel.Click
        saida = Cristal2013.TipoDestino.Excell
        Me.Close()
    End Sub

    Private Sub bt_Word_Click(sender As Object, e As EventArgs) Handles bt_Word.Click
        saida = Cristal2013.TipoDestino.Word
        Me.Close()
    End Sub

    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        ' Set again so that Sair gives -1 even if a value was left from an earlier use of the same
        ' instance.
        saida = -1
        Me.Close()
    End Sub
End Class
