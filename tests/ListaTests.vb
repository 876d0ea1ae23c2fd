Imports Geral
Imports P = Geral.Tests.Pessoa

Public Class ListaTests
    ''' <summary>A person picks a row of the list and presses Enter (or leaves with Escape).</summary>
    Private Shared Function Escolhe(linha As Integer, Optional tecla As Keys = Keys.Enter, Optional visto As Action(Of FrmLista, DataGridView) = Nothing) As Func(Of Form, Boolean)
        Return P.Em(Of FrmLista)(Sub(f)
                                     Dim g As DataGridView = P.Controlo(f, "ListaGrid")
                                     If visto IsNot Nothing Then visto(f, g)
                                     If linha >= 0 Then g.CurrentCell = g.Rows(linha).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                     g.PreProcessMessage(Message.Create(g.Handle, &H100, New IntPtr(tecla), IntPtr.Zero)) ' WM_KEYDOWN
                                 End Sub)
    End Function

    <Fact>
    Public Sub J12_Lista_Mostra()
        Dim dt As New DataTable
        dt.Columns.Add("Codigo")
        dt.Columns.Add("Nome")
        dt.Rows.Add("A1", "Ana")
        dt.Rows.Add("B2", "Bruno")
        Dim visto = ""
        Dim l As New Lista With {.Titulo = "Clientes", .LarguraDaJanela = 420}
        Using p As New Pessoa(Escolhe(1, visto:=Sub(f, g) visto = f.Text & "," & f.Width & "," & g.Rows.Count), Escolhe(-1, Keys.Escape), Escolhe(-1, Keys.Escape))
            l.Lista_Prepara(dt)
            Assert.Equal("B2", l.Lista_Mostra().GetValue("Codigo"))
            ' Closed without a pick: the current record, or Nothing when none is current.
            l.Lista_Prepara(dt)
            Assert.Equal("Ana", l.Lista_Mostra().GetValue("Nome"))
            l.Lista_Prepara(dt.Clone)
            Assert.Null(l.Lista_Mostra())
        End Using
        Assert.Equal("Clientes,420,2", visto)
    End Sub

    <Fact>
    Public Sub J11_ClickBotoes_copia_mykey()
        Dim frm As New FrmMapaPedidos With {.Conection = Ligacao("Exemplo")}
        frm.CriarCampos("01Loja", "n_Loja", FrmMapaPedidos.TipoCampo.tx_TextBox, "", "", "SELECT Loja AS mykey, Nome FROM Lojas", "")
        frm.CriarCampos("02Vazio", "n_Vazio", FrmMapaPedidos.TipoCampo.tx_TextBox, "x", "", "SELECT Loja AS mykey FROM Lojas WHERE Loja = 0", "")
        frm.CriarCampos("04Cliente", "s_Cliente", FrmMapaPedidos.TipoCampo.tx_TextBoxRange, "", "", "SELECT Cliente AS mykey, Nome FROM Clientes",
                        "SELECT Cliente AS mykey, Nome FROM Clientes ORDER BY Cliente DESC")
        Dim colunas = ""
        Using p As New Pessoa(P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_01Loja")),
                              Escolhe(1, visto:=Sub(f, g) colunas = String.Join(",", g.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Name))),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_04Cliente_1")),
                              Escolhe(0),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_02Vazio")),
                              Escolhe(-1, Keys.Escape),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "Sair")))
            frm.ShowDialog()
            Assert.True(p.Feito)
        End Using
        Assert.Equal("Nome", colunas)
        Assert.Equal("7,,C003,", P.Le(frm, "tb_01Loja", "tb_04Cliente", "tb_04Cliente_1", "tb_02Vazio"))
    End Sub
End Class
