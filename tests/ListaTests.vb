Imports Geral
Imports P = Geral.Tests.Pessoa

Public Class ListaTests
    ''' <summary>
    ''' A person goes down the list to a row with the arrow key and presses Enter (or, with -1, presses
    ''' Escape at once).
    ''' </summary>
    Private Shared Function Escolhe(linha As Integer, Optional visto As Action(Of FrmLista, DataGridView) = Nothing) As Func(Of Form, Boolean)
        ' With no row current, the first Down only makes row 0 current, so Down is pressed linha+1
        ' times: linha = 1 gives two presses and ends on row 1. With -1 the loop runs zero times
        ' and Escape is pressed.
        Return P.Em(Of FrmLista)(Sub(f)
                                     Dim g As DataGridView = P.Controlo(f, "ListaGrid")
                                     If visto IsNot Nothing Then visto(f, g)
                                     For i = 0 To linha
                                         Tecla(g, Keys.Down)
                                     Next
                                     Tecla(g, If(linha < 0, Keys.Escape, Keys.Enter))
                                 End Sub)
    End Function

    ''' <summary>A key pressed, as the message loop hands it on: first to the form, then to the control.</summary>
    Private Shared Sub Tecla(g As DataGridView, k As Keys)
        ' PreProcessMessage gives the form and control first chance at keys such as Enter and
        ' Escape; other keys go to the protected WndProc, reached by reflection, which raises the
        ' grid's key handling.
        Dim m = Message.Create(g.Handle, &H100, New IntPtr(k), IntPtr.Zero) ' WM_KEYDOWN
        If Not g.PreProcessMessage(m) Then GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {m})
    End Sub

    <Fact>
    Public Sub Lista_Mostra()
        Dim dt As New DataTable
        dt.Columns.Add("Codigo")
        dt.Columns.Add("Nome")
        dt.Rows.Add("A1", "Ana")
        dt.Rows.Add("B2", "Bruno")
        Dim visto = ""
        Dim l As New Lista With {.Titulo = "Clientes", .LarguraDaJanela = 420}
        ' The first pick also records the list's title, width and row count; the second closes the
        ' list with Escape.
        Using p As New Pessoa(Escolhe(1, visto:=Sub(f, g) visto = f.Text & "," & f.Width & "," & g.Rows.Count), Escolhe(-1))
            l.Lista_Prepara(dt)
            ' Two presses of Down land on the second row, whose Codigo is B2.
            Assert.Equal("B2", l.Lista_Mostra().GetValue("Codigo"))
            ' Closed without a pick: no row is current, so no record.
            l.Lista_Prepara(dt)
            Assert.Null(l.Lista_Mostra())
        End Using
        Assert.Equal("Clientes,420,2", visto)
    End Sub

    <Fact>
    Public Sub ClickBotoes_copia_mykey()
        Dim frm As New FrmMapaPedidos With {.Conection = Ligacao("Exemplo")}
        ' Arguments: field name, prompt, field type, default text, an empty argument, the query
        ' the button lists, and for a range a second query for the upper end.
        frm.CriarCampos("01Loja", "n_Loja", FrmMapaPedidos.TipoCampo.tx_TextBox, "", "", "SELECT Loja AS mykey, Nome FROM Lojas", "")
        frm.CriarCampos("02Loja", "n_Loja", FrmMapaPedidos.TipoCampo.tx_TextBox, "XYZ", "", "SELECT Loja AS mykey FROM Lojas", "")
        frm.CriarCampos("04Cliente", "s_Cliente", FrmMapaPedidos.TipoCampo.tx_TextBoxRange, "", "", "SELECT Cliente AS mykey, Nome FROM Clientes",
                        "SELECT Cliente AS mykey, Nome FROM Clientes ORDER BY Cliente DESC")
        Dim colunas = ""
        ' Steps in order: bt_01Loja opens the list and the second row is picked; bt_04Cliente_1
        ' opens the range's upper-end list, whose query sorts descending, and its first row is
        ' picked; bt_02Loja's list is closed with Escape; then the form is left with Sair.
        Using p As New Pessoa(P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_01Loja")),
                              Escolhe(1, visto:=Sub(f, g) colunas = String.Join(",", g.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Name))),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_04Cliente_1")),
                              Escolhe(0),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "bt_02Loja")),
                              Escolhe(-1),
                              P.Em(Of FrmMapaPedidos)(Sub(f) P.Clicar(f, "Sair")))
            frm.ShowDialog()
            Assert.True(p.Feito)
        End Using
        ' The mykey column is hidden in the list, so only Nome shows, while the picked row's key
        ' is what reaches the text box.
        Assert.Equal("Nome", colunas)
        ' The range's lower box stays empty because only its upper end was picked, and the list
        ' closed with Escape leaves tb_02Loja empty.
        Assert.Equal("7,,C003,", P.Le(frm, "tb_01Loja", "tb_04Cliente", "tb_04Cliente_1", "tb_02Loja"))
        Assert.Equal("Cliente de ,até ", P.Le(frm, "lb_04Cliente", "lb_04Cliente_1"))
    End Sub
End Class
