''' <summary>
''' Edits the [eMail] settings that Mail.Enviar reads from the ini file named by Percurso. The
''' password is shown decoded and stored encoded.
''' </summary>
Public Class frmMailConfig
    ''' <summary>
    ''' Set this before the form is shown: the load and the confirm both point ini at this path
    ''' instead of the program's own ini.
    ''' </summary>
    Public Percurso As String = String.Empty
    Private Const Grupo As String = "eMail"

    Private Sub frmMailConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim MyIni As New ini
        Dim oBase As New Base
        MyIni.FicheiroIni = Percurso
        tb_Servidor.Text = MyIni.Ler(Grupo, "Servidor")
        tb_Porta.Text = MyIni.Ler(Grupo, "Porta")
        ' Only a stored 1 checks the box; a missing key, read as an empty string, leaves it clear.
        ck_ssl.Checked = (MyIni.Ler(Grupo, "ssl") = "1")
        ck_Autenticacao.Checked = (MyIni.Ler(Grupo, "Autenticacao") = "1")
        tb_Utilizador.Text = MyIni.Ler(Grupo, "Utilizador")
        ' Shown decoded here and written back through Encripta on confirm, so the two must stay a
        ' matching pair.
        tb_Password.Text = oBase.Desencripta(MyIni.Ler(Grupo, "Password"))
        tb_De.Text = MyIni.Ler(Grupo, "De")
        tb_Bcc.Text = MyIni.Ler(Grupo, "Bcc")
    End Sub

    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        Dim MyIni As New ini
        Dim oBase As New Base
        MyIni.FicheiroIni = Percurso
        ' Each Escrever rereads and rewrites the whole file; keys already present keep their
        ' place.
        MyIni.Escrever(Grupo, "Servidor", tb_Servidor.Text)
        MyIni.Escrever(Grupo, "Porta", tb_Porta.Text)
        MyIni.Escrever(Grupo, "ssl", If(ck_ssl.Checked, "1", "0"))
        MyIni.Escrever(Grupo, "Autenticacao", If(ck_Autenticacao.Checked, "1", "0"))
        MyIni.Escrever(Grupo, "Utilizador", tb_Utilizador.Text)
        MyIni.Escrever(Grupo, "Password", oBase.Encripta(tb_Password.Text))
        MyIni.Escrever(Grupo, "De", tb_De.Text)
        MyIni.Escrever(Grupo, "Bcc", tb_Bcc.Text)
        Me.Close()
    End Sub

    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        Me.Close()
    End Sub
End Class
