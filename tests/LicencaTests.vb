Imports Geral
Imports P = Geral.Tests.Pessoa

''' <summary>The licence database stand-in has no licence and no machine: the check always refuses.</summary>
Public Class LicencaTests
    Public Sub New()
        ' The test class is built anew for each test, so this points GERAL_LICENCA_LIGACAO at the
        ' isiLic database before each one runs.
        Environment.SetEnvironmentVariable("GERAL_LICENCA_LIGACAO", Ligacao("isiLic"))
    End Sub

    <Fact>
    Public Sub VerificaLicenca_pede_a_senha_e_recusa()
        Dim ad As New AcessoDados With {.ConectionString = Ligacao("isiLic")}
        ' Rows left by earlier runs stay in the table, so only the increase is checked.
        Dim antes = ad.DataTable_Get("SELECT * FROM isi_Acesso").Rows.Count
        Dim l As New Licenca With {.Aplicacao = 5, .VersaoApp = "2.1.0.0"}
        ' Two answers for two Licenciamento input prompts, taken in order: an empty one, then a
        ' password that matches no licence.
        Using p As New Pessoa(P.Escreve("Licenciamento", ""), P.Escreve("Licenciamento", "uma senha"))
            Assert.False(l.VerificaLicenca())
            Assert.Equal("Nao foi introduzida a senha de licenciamento", l.Mensagem)
            Assert.False(l.VerificaLicenca())
            Assert.Equal("Licença indicada não existe.", l.Mensagem)
        End Using
        Dim acessos = ad.DataTable_Get("SELECT Acesso_Processador_SerialNumber, Aplicacao_Id, Acesso_Versao FROM isi_Acesso").Rows
        ' Each attempt, including the one with no password, adds one isi_Acesso row; the newest
        ' holds the host name, application 5 and the version.
        Assert.Equal(antes + 2, acessos.Count)
        Assert.Equal(Net.Dns.GetHostName & ",5,2.1.0.0", String.Join(",", acessos(acessos.Count - 1).ItemArray))
    End Sub

    <Fact>
    Public Sub Info_nao_encontra_a_licenca()
        Dim l As New Licenca With {.Aplicacao = 5, .VersaoApp = "2.1.0.0"}
        Using p As New Pessoa(P.Escreve("Licenciamento", "uma senha"))
            l.VerificaLicenca()
        End Using
        ' Info is asked only after a failed check, and finds no licence to report on.
        Assert.False(l.Info())
        Assert.Equal("Não foi possivel encontrar a licença.", l.Mensagem)
    End Sub
End Class
