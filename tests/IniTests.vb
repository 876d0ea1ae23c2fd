Imports Geral
Imports P = Geral.Tests.Pessoa

Public Class IniTests
    ''' <summary>
    ''' The file is written only when text is given, so NovoIni() yields a path with no file behind
    ''' it, which is used to check reading a missing file.
    ''' </summary>
    Private Shared Function NovoIni(Optional texto As String = Nothing) As String
        Dim f = Temporario(".ini")
        If texto IsNot Nothing Then File.WriteAllText(f, texto)
        Return f
    End Function

    <Fact>
    Public Sub Ini_regras()
        ' Holds a comment line, a blank line between sections and LF line ends, so the test can
        ' check that writing keeps all of these where they are.
        Dim f = NovoIni("; topo" & vbLf & "[SQL]" & vbLf & "Servidor=velho" & vbLf & vbLf & "[Outra]" & vbLf & "Chave=1" & vbLf)
        Dim i As New ini With {.FicheiroIni = f}
        ' Section and key names are matched without regard to case.
        Assert.Equal("velho", i.Ler("Sql", "SERVIDOR"))
        ' A missing key, a missing section and a missing file all read as an empty string.
        Assert.Equal("", i.Ler("SQL", "Falta"))
        Assert.Equal("", i.Ler("Falta", "Servidor"))
        Assert.Equal("", New ini With {.FicheiroIni = NovoIni()}.Ler("SQL", "Servidor"))
        ' Writing an existing key replaces its line in place, using the key's spelling from this
        ' call; a new key goes at the end of its section, before the blank line; a new section is
        ' added at the end of the file; the expected lines below show all three.
        i.Escrever("sql", "servidor", "novo")
        i.Escrever("SQL", "Empresa", "E1")
        i.Escrever("Nova", "K", "V")
        Assert.Equal({"; topo", "[SQL]", "servidor=novo", "Empresa=E1", "", "[Outra]", "Chave=1", "[Nova]", "K=V"}, File.ReadAllLines(f))
    End Sub

    <Fact>
    Public Sub Ligacaodados_Criar_e_ConnectionString_Get()
        Dim f = NovoIni()
        ' When Ligacaodados_Criar shows frmSql, the scripted person fills the four fields and
        ' confirms, and the method writes them to f.
        Using p As New Pessoa(P.Em(Of frmSql)(Sub(frm)
                                                  P.Preenche(frm, "cb_Servidor", "127.0.0.1,1433", "cb_BaseDeDados", "Empresa1", "campo_username", "sa", "campo_password", "Segredo")
                                                  P.Clicar(frm, "Confirmar")
                                              End Sub))
            Assert.True(New Base().Ligacaodados_Criar(f))
        End Using
        Dim i As New ini With {.FicheiroIni = f}
        Assert.Equal("127.0.0.1,1433", i.Ler("SQL", "Servidor"))
        ' The password is saved in its encrypted form, not as typed.
        Assert.Equal(New Base().Encripta("Segredo"), i.Ler("SQL", "Password"))
        ' ConnectionString_Get decrypts the password; its fixed text reads Persist with a capital
        ' P, unlike LigacaoBaseDados, so each method has its own expected string.
        Assert.Equal("Data Source=127.0.0.1,1433;Initial Catalog=Empresa1;Persist security info=True; Application Name=Geral;User ID=sa;Password=Segredo", New Base().ConnectionString_Get(f))
        ' Leaving with Sair must return False and leave the file byte for byte as it was.
        Dim antes = File.ReadAllText(f)
        Using p As New Pessoa(P.Em(Of frmSql)(Sub(frm) P.Clicar(frm, "Sair")))
            Assert.False(New Base().Ligacaodados_Criar(f))
        End Using
        Assert.Equal(antes, File.ReadAllText(f))
    End Sub

    Private Shared Function IniSql() As String
        Return NovoIni("[SQL]" & vbLf & "Servidor=S1" & vbLf & "Empresa=E1" & vbLf & "Username=u1" & vbLf & "Password=" & New Base().Encripta("pw1") & vbLf)
    End Function

    <Fact>
    Public Sub Connection_Show_Confirmar()
        Dim f = IniSql()
        Dim visto As String = ""
        Using p As New Pessoa(P.Em(Of frmSql)(Sub(frm)
                                                  ' The form opens filled from the ini, with the
                                                  ' password shown decrypted as pw1.
                                                  visto = P.Le(frm, "cb_Servidor", "cb_BaseDeDados", "campo_username", "campo_password")
                                                  P.Preenche(frm, "campo_password", "pw2")
                                                  P.Clicar(frm, "Confirmar")
                                              End Sub))
            Assert.True(New cl_SqlConnection().Connection_Show(f))
        End Using
        Assert.Equal("S1,E1,u1,pw1", visto)
        ' Only the password was changed, and it is saved encrypted again.
        Assert.Equal(New Base().Encripta("pw2"), New ini With {.FicheiroIni = f}.Ler("SQL", "Password"))
    End Sub

    <Fact>
    Public Sub Connection_Show_Sair_deixa_o_ficheiro()
        Dim f = IniSql()
        Dim antes = File.ReadAllText(f)
        Using p As New Pessoa(P.Em(Of frmSql)(Sub(frm)
                                                  ' A server typed in and then dropped with Sair must
                                                  ' not reach the file.
                                                  P.Preenche(frm, "cb_Servidor", "outro")
                                                  P.Clicar(frm, "Sair")
                                              End Sub))
            Call New cl_SqlConnection().Connection_Show(f)
        End Using
        Assert.Equal(antes, File.ReadAllText(f))
    End Sub

    <Fact>
    Public Sub Mail_Configurar_Confirmar_e_Sair()
        ' The file starts with only Servidor and an encrypted Password under the eMail section.
        Dim f = NovoIni("[eMail]" & vbLf & "Servidor=smtp1" & vbLf & "Password=" & New Base().Encripta("pw") & vbLf)
        Dim visto As String = ""
        ' The two scripted forms are used in order by the two Configurar calls: the first sets
        ' port, sender and authentication and confirms; the second changes the port to 25 but
        ' leaves with Sair, so 2525 remains.
        Using p As New Pessoa(P.Em(Of frmMailConfig)(Sub(frm)
                                                         visto = P.Le(frm, "tb_Servidor", "tb_Password")
                                                         P.Preenche(frm, "tb_Porta", "2525", "tb_De", "a@b.pt")
                                                         CType(P.Controlo(frm, "ck_Autenticacao"), CheckBox).Checked = True
                                                         P.Clicar(frm, "Confirmar")
                                                     End Sub),
                              P.Em(Of frmMailConfig)(Sub(frm)
                                                         P.Preenche(frm, "tb_Porta", "25")
                                                         P.Clicar(frm, "Sair")
                                                     End Sub))
            Dim m As New Mail With {.PercursoFicheiroConfiguracao = f}
            m.Configurar()
            m.Configurar()
        End Using
        Assert.Equal("smtp1,pw", visto)
        Dim i As New ini With {.FicheiroIni = f}
        ' Confirming writes fields that were not in the file before: Autenticacao as 1 for the
        ' ticked box and ssl as 0. The password comes back still encrypted and unchanged.
        Assert.Equal("2525|a@b.pt|1|0|" & New Base().Encripta("pw"),
                     String.Join("|", i.Ler("eMail", "Porta"), i.Ler("eMail", "De"), i.Ler("eMail", "Autenticacao"), i.Ler("eMail", "ssl"), i.Ler("eMail", "Password")))
    End Sub

    <Fact>
    Public Sub Sage100C_Confirmar_e_Sair()
        Dim f = NovoIni("[Api 100C]" & vbLf & "PercWindows=C:\Sage" & vbLf & "Login=u" & vbLf & "Password=" & New Base().Encripta("pw") & vbLf)
        Dim visto As String = ""
        ' The steps run in order: the first Sage100C form reads and fills its fields and clicks
        ' bt_Log, which opens the folder browser; the browser takes its first node; the third step
        ' acts on the same form again, whose tb_Log now shows the chosen folder, and confirms.
        Using p As New Pessoa(P.Em(Of Sage100C)(Sub(frm)
                                                    visto = P.Le(frm, "tb_Percurso", "tb_Utilizador", "tb_Password")
                                                    P.Preenche(frm, "tb_Empresa", "E9", "tb_Password", "novo")
                                                    P.Clicar(frm, "bt_Log")
                                                End Sub),
                              P.Quando(Function(d) d.Text = "Browse For Folder",
                                       Sub(d)
                                           Dim pastas = P.Todos(d).OfType(Of TreeView).First
                                           pastas.SelectedNode = pastas.Nodes(0)
                                           P.Clicar(d, "OK")
                                       End Sub),
                              P.Em(Of Sage100C)(Sub(frm)
                                                    visto &= "," & P.Le(frm, "tb_Log")
                                                    P.Clicar(frm, "Confirmar")
                                                End Sub),
                              P.Em(Of Sage100C)(Sub(frm)
                                                    P.Preenche(frm, "tb_Empresa", "descartado")
                                                    P.Clicar(frm, "Sair")
                                                End Sub))
            Call New Sage100C With {.FicheiroIni = f}.ShowDialog()
            Call New Sage100C With {.FicheiroIni = f}.ShowDialog()
        End Using
        Dim c As New cl_Sage100c With {.FicheiroIni = f}
        c.Ler()
        ' The chosen folder depends on the machine's first tree node, so it is only compared with
        ' what Ler loads, and checked for being non-empty.
        Assert.Equal("C:\Sage,u,pw," & c.PercursoLog, visto)
        Assert.NotEqual("", c.PercursoLog)
        ' E9 and the new password come from the confirmed first dialog; the second dialog's
        ' discarded value is absent.
        Assert.Equal("E9,novo", c.Empresa & "," & c.Password)
    End Sub
End Class
