Imports Geral
Imports P = Geral.Tests.Pessoa

Public Class MapasTests
    ''' <summary>
    ''' Printed output builds up in this file across tests; Impresso gives its current length, so a
    ''' test reads only what was added after its starting length.
    ''' </summary>
    Private Shared ReadOnly Impressora As String = Path.Combine(Path.GetTempPath(), "impressora", "predefinida.txt")

    Private Shared Function Impresso() As Integer
        Return If(File.Exists(Impressora), File.ReadAllText(Impressora).Length, 0)
    End Function

    Private Shared Function NovoMapa(Optional nome As String = "Vendas.rpt") As Cristal2013
        ' A Cristal2013 set up for the example folder's report and the Exemplo database, so each
        ' test changes only what it needs.
        Return New Cristal2013 With {.PercursoMapa = Exemplo, .NomeDoMapa = nome, .SqlServidor = SqlServidor,
            .SqlNomeBaseDados = "Exemplo", .SqlUser = SqlUser, .SqlPassword = SqlSenha, .Connection = Ligacao("Exemplo")}
    End Function

    ''' <summary>
    ''' Runs a report while a person answers its dialogs, then the destination's own (a destination
    ''' is a TipoDestino name and the text of its button), and gives what came out there.
    ''' </summary>
    Private Shared Function Corre(mapa As Func(Of Boolean), destino As String, ParamArray antes() As Func(Of Form, Boolean)) As String
        ' The destination decides the extra answer: Impressora adds an OK to the Print dialog, and
        ' Pdf, Excell and Word add a save dialog given this temporary file.
        Dim ficheiro = Temporario(".out")
        Dim inicio = Impresso()
        Dim passos As New List(Of Func(Of Form, Boolean))(antes)
        If destino = "Impressora" Then passos.Add(P.Responde("Print", "OK"))
        If {"Pdf", "Excell", "Word"}.Contains(destino) Then passos.Add(P.Guarda(ficheiro))
        Using p As New Pessoa(passos.ToArray)
            Assert.True(mapa(), String.Join("|", p.Mensagens))
            ' Feito checks that every scripted step was used, so an unexpected or missing dialog
            ' fails here.
            Assert.True(p.Feito)
        End Using
        Select Case destino
            Case "Ecran"
                ' Single requires exactly one viewer open; Using closes it, so the next run does
                ' not find two.
                Using visu As FrmVisu = Application.OpenForms.OfType(Of FrmVisu).Single
                    Assert.Equal("Vendas por cliente", visu.Text)
                    Return P.Controlo(visu, "Cristal").Text
                End Using
            Case "Impressora"
                Return File.ReadAllText(Impressora).Substring(inicio)
            Case Else
                Return File.ReadAllText(ficheiro)
        End Select
    End Function

    <Fact>
    Public Sub Cristal_ExtraiMapa_imprime()
        Dim c As New Cristal With {.NomeDoMapa = Exemplo & "Vendas.rpt", .SqlServidor = "SERVIDOR", .SqlUser = "u", .SqlPassword = "p"}
        Dim inicio = Impresso()
        Using p As New Pessoa()
            Assert.True(c.ExtraiMapa())
            Assert.Equal(5, p.Mensagens.Count)
            Assert.Equal("Nome =01Loja" & vbCrLf & "PromptText=n_Loja", p.Mensagens(0))
        End Using
        Dim texto = File.ReadAllText(Impressora).Substring(inicio)
        ' Splitting on the connection line and subtracting one counts its occurrences: two
        ' occurrences give three pieces.
        Assert.Equal(2, Split(texto, "Ligacao SERVIDOR: BaseDados=; Utilizador=u; Password=p").Length - 1)
        Assert.Contains("05Zona: 123456789", texto)
        ' A report path with no file gives False.
        Assert.False(New Cristal With {.NomeDoMapa = Exemplo & "Falta.rpt"}.ExtraiMapa())
    End Sub

    <Theory>
    <InlineData("Pdf")>
    <InlineData("Excell")>
    <InlineData("Word")>
    <InlineData("Impressora")>
    <InlineData("Ecran")>
    <InlineData("Pedir")>
    Public Sub ExecutaMapa(destino As String)
        Dim c = NovoMapa()
        c.Destino = [Enum].Parse(GetType(Cristal2013.TipoDestino), destino)
        ' The 42 in the second slot becomes 01Loja's value, as the output lines checked below
        ' show.
        c.ParametrosLIvres.AddRange({"", "42"})
        Dim texto = If(destino = "Pedir",
            Corre(AddressOf c.ExecutaMapa, "Word", P.Em(Of frmDestino)(Sub(f) P.Clicar(f, "Word"))),
            Corre(AddressOf c.ExecutaMapa, destino))
        Assert.Equal(2, Split(texto, "Ligacao " & SqlServidor & ": BaseDados=Exemplo; Utilizador=sa; Password=" & SqlSenha).Length - 1)
        Assert.Contains("01Loja: 42", texto)
        ' Both ends of the 04Cliente range hold the same value.
        Assert.Contains("04Cliente: 100337120 .. 100337120", texto)
    End Sub

    <Fact>
    Public Sub ExecutaMapa_e_ExtraiMapa_sem_mapa_sem_ligacao_e_Sair()
        ' Four answers used in the order of the calls below: the missing report message, the
        ' failed connection message, Sair on the parameter form, and Cancel on the Print dialog.
        Using p As New Pessoa(P.Responde("O mapa indicado não existe", "OK"), P.Responde("Não foi possivel ligar o mapa a base de dados !", "OK"),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "Sair")), P.Responde("Print", "Cancel"))
            Assert.False(NovoMapa("Falta.rpt").ExecutaMapa())
            Dim semServidor As New Cristal2013 With {.PercursoMapa = Exemplo, .NomeDoMapa = "Vendas.rpt"}
            Dim eventos As New List(Of String)
            AddHandler semServidor.Mapa_Termina, Sub(b) eventos.Add("Termina " & b)
            Assert.False(semServidor.ExecutaMapa())
            Assert.False(semServidor.ExtraiMapa())
            ' ExecutaMapa without a server raises Mapa_Termina once with False, while ExtraiMapa
            ' without a server raises no event at all.
            Assert.Equal({"Termina False"}, eventos)
            Dim c = NovoMapa()
            c.ParametrosLIvres.AddRange({"", "", "", "", "", "PT"})
            ' The parameter form is shown and left with Sair, so extraction fails.
            Assert.False(c.ExtraiMapa())
            Dim inicio = Impresso()
            c = NovoMapa()
            c.Destino = Cristal2013.TipoDestino.Impressora
            c.ParametrosLIvres.AddRange({"", "42"})
            ' Cancelling the Print dialog gives False and adds nothing to the printer file.
            Assert.False(c.ExecutaMapa())
            Assert.Equal(inicio, Impresso())
            ' No free parameters: 01Loja can't be filled.
            c = NovoMapa()
            c.Destino = Cristal2013.TipoDestino.Ecran
            Assert.False(c.ExecutaMapa())
            Assert.True(p.Feito)
        End Using
    End Sub

    <Theory>
    <InlineData("Pdf")>
    <InlineData("Excell")>
    <InlineData("Word")>
    Public Sub ExecutaMapa_mapa_sem_titulo_exporta(destino As String)
        Dim pasta = Temporario("/")
        Directory.CreateDirectory(pasta)
        ' A copy of the report with its Titulo= line removed; the exports must still succeed
        ' without it.
        File.WriteAllLines(pasta & "Vendas.rpt", File.ReadAllLines(Exemplo & "Vendas.rpt").Where(Function(l) Not l.StartsWith("Titulo=")))
        Dim c = NovoMapa()
        c.PercursoMapa = pasta
        c.Destino = [Enum].Parse(GetType(Cristal2013.TipoDestino), destino)
        c.ParametrosLIvres.AddRange({"", "42"})
        Assert.Contains("01Loja: 42", Corre(AddressOf c.ExecutaMapa, destino))
    End Sub

    <Theory>
    <InlineData("Pdf")>
    <InlineData("Excell")>
    <InlineData("Word")>
    <InlineData("Impressora")>
    <InlineData("Ecran")>
    Public Sub ExtraiMapa_pedido(botao As String)
        Dim c = NovoMapa()
        c.ParametrosLIvres.AddRange({"", "", "", "", "", "PT"})
        Dim eventos As New List(Of String)
        AddHandler c.Mapa_Inicia, Sub() eventos.Add("Inicia")
        AddHandler c.Mapa_Progresso, Sub(m) eventos.Add(m)
        AddHandler c.Mapa_Termina, Sub(b) eventos.Add("Termina " & b)
        Dim campos = "", valores = ""
        Dim texto = Corre(AddressOf c.ExtraiMapa, botao, P.Em(Of FrmMapaPedidos)(
            Sub(f)
                ' Labels sorted by position give the order in which the form lays out the fields.
                campos = String.Join(",", f.Controls.OfType(Of Label).OrderBy(Function(l) l.Top).ThenBy(Function(l) l.Left).Select(Function(l) l.Name))
                valores = P.Le(f, "tb_01Loja", "tb_03Vendedor", "tb_04Cliente", "tb_04Cliente_1", "tb_05Zona") & "," &
                    CType(P.Controlo(f, "dt_02Data"), DateTimePicker).Value.ToString("yyyy-MM-dd") & "," &
                    String.Join("/", CType(P.Controlo(f, "tb_05Zona"), ComboBox).Items.Cast(Of String))
                P.Preenche(f, "tb_03Vendedor", "Rui", "tb_04Cliente_1", "C002")
                P.Clicar(f, botao)
            End Sub))
        Assert.Equal("lb_01Loja,lb_02Data,lb_03Vendedor,lb_04Cliente,lb_04Cliente_1,lb_05Zona", campos)
        ' The form opens with defaults for each field, 1 January of the running year as the date,
        ' and Norte and Sul as the zone choices, so the expected text is built from Now.Year.
        Assert.Equal("3," & Now.Year & ",C001,C003,Norte," & Now.Year & "-01-01,Norte/Sul", valores)
        ' The output carries the edited vendor and the range's edited upper end, while the
        ' untouched fields keep their defaults.
        For Each linha In {"01Loja: 3", "02Data: " & CStr(DateSerial(Now.Year, 1, 1)), "03Vendedor: Rui", "04Cliente: C001 .. C002", "05Zona: Norte"}
            Assert.Contains(linha, texto)
        Next
        ' The events arrive in this order, including one empty progress message just before
        ' Termina.
        Assert.Equal("Inicia,Abrir Mapa,Ligar o mapa a base de dados,Ordenar parametros,Desenha janela,Extrair mapa,,Termina True", String.Join(",", eventos))
    End Sub
End Class
