Imports Geral

Public Class MailTests
    ''' <summary>
    ''' Sets a configuration with no SSL, no authentication and no password, and a fixed Bcc address
    ''' that every message must also reach.
    ''' </summary>
    Private Shared Function IniMail(porta As String, de As String) As String
        Dim f = Temporario(".ini")
        Dim i As New ini With {.FicheiroIni = f}
        i.Escrever("eMail", "Servidor", "127.0.0.1")
        i.Escrever("eMail", "Porta", porta)
        i.Escrever("eMail", "ssl", "0")
        i.Escrever("eMail", "Autenticacao", "0")
        i.Escrever("eMail", "De", de)
        i.Escrever("eMail", "Bcc", "arquivo@exemplo.pt")
        Return f
    End Function

    <Fact>
    Public Sub Enviar()
        ' The SMTP port comes from GERAL_SMTP_PORTA, or 2525 when unset.
        Dim m As New Mail With {.PercursoFicheiroConfiguracao = IniMail(If(Environment.GetEnvironmentVariable("GERAL_SMTP_PORTA"), "2525"), "loja@exemplo.pt")}
        Dim passos As New List(Of String)
        AddHandler m.Progresso, Sub(s) passos.Add(s)
        Dim assunto = "Teste " & Guid.NewGuid.ToString
        Using p As New Pessoa()
            ' If sending fails, the assertion message carries the texts of any message boxes the
            ' person saw.
            Assert.True(m.Enviar("a@exemplo.pt, b@exemplo.pt", "c@exemplo.pt", "d@exemplo.pt", assunto, "<p>Bom dia</p>", True), String.Join("|", p.Mensagens))
        End Using
        ' Progresso fires once per stage, in this order.
        Assert.Equal("Ler configurações,Ligar ao servidor,Compor Mensagem,Enviar mensagem", String.Join(",", passos))
        ' The mail server writes each received message as a file in the Maildir's new folder; the
        ' GUID in the subject picks out this run's message.
        Dim pasta = Path.Combine(If(Environment.GetEnvironmentVariable("GERAL_MAILDIR"), "/tmp/maildir"), "new")
        Dim recebidas = Directory.GetFiles(pasta).Select(Function(f) File.ReadAllText(f)).Where(Function(t) t.Contains(assunto)).ToList
        Assert.Single(recebidas)
        ' All four addresses passed to Enviar and the ini's Bcc must appear among the recipients,
        ' and the body is sent as HTML because the last argument was True.
        For Each parte In {"X-MailFrom: loja@exemplo.pt", "X-RcptTo: a@exemplo.pt, b@exemplo.pt, c@exemplo.pt, d@exemplo.pt, arquivo@exemplo.pt", "Content-Type: text/html", "<p>Bom dia</p>"}
            Assert.Contains(parte, recebidas(0))
        Next
    End Sub

    <Fact>
    Public Sub Enviar_porta_invalida_e_De_vazio()
        Dim erros As New List(Of String), caixas As New List(Of String)
        ' A port that is not a number and an empty sender, each in its own configuration.
        For Each m In {New Mail With {.PercursoFicheiroConfiguracao = IniMail("abc", "loja@exemplo.pt")},
                       New Mail With {.PercursoFicheiroConfiguracao = IniMail("2525", "")}}
            AddHandler m.Erro, Sub(n, s) erros.Add(n & " " & s)
            Using p As New Pessoa()
                Assert.False(m.Enviar("a@exemplo.pt", "", "", "x", "x", False))
                ' Single requires exactly one message box for each failed send.
                caixas.Add(p.Mensagens.Single)
            End Using
        Next
        ' Erro carries the error's number and message: the bad port's is a conversion error (13).
        Assert.Equal("13 " & caixas(0), erros(0))
        ' For the empty sender only the text after the error number is compared, as it must appear
        ' within the box's message.
        Assert.Contains(erros(1).Substring(erros(1).IndexOf(" ") + 1), caixas(1))
    End Sub
End Class
