Imports System.Data.SqlClient
Imports Geral
Imports P = Geral.Tests.Pessoa

Public Class BaseDadosTests
    ''' <summary>
    ''' Writes the four SQL keys that LigacaoBaseDados reads into the given ini file, with the
    ''' password passed through Base.Encripta as the file stores it, and returns the same path so
    ''' the call can be nested inside another call.
    ''' </summary>
    Private Shared Function IniSql(ficheiro As String, servidor As String, senha As String) As String
        Dim i As New ini With {.FicheiroIni = ficheiro}
        i.Escrever("SQL", "Servidor", servidor)
        i.Escrever("SQL", "Empresa", "Teste")
        i.Escrever("SQL", "Username", SqlUser)
        i.Escrever("SQL", "Password", New Base().Encripta(senha))
        Return ficheiro
    End Function

    <Fact>
    Public Sub LigacaoBaseDados()
        Dim cs = "", s = "", u = "", pw = "", db = ""
        ' The five strings are filled by LigacaoBaseDados and read back below, so they are
        ' declared empty first and the call's own result only says whether the connection worked.
        Assert.True(New Base().LigacaoBaseDados(cs, s, u, pw, db, IniSql(Temporario(".ini"), SqlServidor, SqlSenha)))
        Assert.Equal(String.Join(",", SqlServidor, SqlUser, SqlSenha, "Teste"), String.Join(",", s, u, pw, db))
        ' The built string puts persist security info and Application Name between the catalogue
        ' and the credentials, so it is compared whole rather than piece by piece.
        Assert.Equal("Data Source=" & SqlServidor & ";Initial Catalog=Teste;persist security info=True; Application Name=Geral;User ID=sa;Password=" & SqlSenha, cs)
        ' The ini's default file is the running program's, with the extension .ini.
        Dim proprio = IniSql(Path.ChangeExtension(Application.ExecutablePath, ".ini"), SqlServidor, SqlSenha)
        ' LigacaoBaseDados_Verificar takes no file name, so the ini beside the executable is
        ' written first; Finally deletes it even when the assertion fails, so no later test finds
        ' it.
        Try
            Assert.True(New Base().LigacaoBaseDados_Verificar(cs, s, u, pw, db))
        Finally
            File.Delete(proprio)
        End Try
    End Sub

    <Fact>
    Public Sub LigacaoBaseDados_senha_errada_sem_servidor_e_chave_vazia()
        Dim cs = "", s = "", u = "", pw = "", db = ""
        ' A wrong password or an unreachable port gives False, while an empty server throws with
        ' the configuration message instead.
        Assert.False(New Base().LigacaoBaseDados(cs, s, u, pw, db, IniSql(Temporario(".ini"), SqlServidor, "errada")))
        Assert.False(New Base().LigacaoBaseDados(cs, s, u, pw, db, IniSql(Temporario(".ini"), "127.0.0.1,1", SqlSenha)))
        Dim e = Assert.Throws(Of Exception)(Function() New Base().LigacaoBaseDados(cs, s, u, pw, db, IniSql(Temporario(".ini"), "", SqlSenha)))
        Assert.Equal("Erro no preenchimento da configuração de ligação ao SQL", e.Message)
    End Sub

    <Fact>
    Public Sub sistema_regista_a_versao()
        ' A fresh database name on each run means the row numbered 7 in isi_sistema holds only
        ' what this test writes.
        Dim ligacao = Ambiente.Ligacao("Sistema" & Guid.NewGuid.ToString("N"))
        Dim ad As New AcessoDados With {.ConectionString = ligacao}
        Dim guardada = Function() String.Join(",", ad.DataTable_Get("SELECT VersaoCatalogo, versaoEXE FROM isi_sistema WHERE Numero = 7").Rows(0).ItemArray)
        Dim s As New Sistema
        Assert.True(s.sistema(7, "1.2.3.4", ligacao))
        Assert.Equal("0,01.02.003.0004", guardada())
        s.sistema(7, "1.10.0.0", ligacao)
        Assert.Equal("0,01.10.000.0000", guardada())
        Using p As New Pessoa(P.Responde("Deve fazer o upgrade para a versão 10.00.000.0000", "OK"))
            s.sistema(7, "9.0.0.0", ligacao)
            s.sistema(7, "10.0.0.0", ligacao)
            Assert.Equal("0,10.00.000.0000", guardada())
            s.sistema(7, "9.2.3.4", ligacao)
            Assert.True(p.Feito)
        End Using
        Assert.Equal("0,10.00.000.0000", guardada())
    End Sub

    <Fact>
    Public Sub AcessoDados_erro_de_SQL_chega_ao_chamador()
        Dim ad As New AcessoDados With {.ConectionString = Ligacao("Teste")}
        ' A query on a missing table is not swallowed: the SqlException reaches the caller.
        Assert.Throws(Of SqlException)(Function() ad.DataTable_Get("SELECT * FROM NaoExiste"))
    End Sub
End Class
