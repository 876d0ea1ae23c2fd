' Builds a report-parameter form at run time and records where the report should be sent. Callers
' add rows of fields through CriarCampos or CriarCombo. Each row is placed at LinhaNumero times 30
' pixels, and the shared LinhaNumero counter moves down after each row so the fields stack. A
' "..." button beside a text box holds a SQL query in its Tag; clicking it runs the query, shows
' the rows in a pick list and copies the chosen mykey into the matching text box. The output
' buttons store a destination in saida and hide the form, so the caller can read both the choice
' and the field values afterwards.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Public Class FrmMapaPedidos
    ' Base de dados
    Public Conection As String

    ''' <summary>
    ''' Shared Click handler for every lookup button made by CriarBotao. The clicked button is the
    ''' active control, so its Tag gives the query and its own name gives the target box, e.g.
    ''' bt_cliente becomes tb_cliente.
    ''' </summary>
    Sub ClickBotoes()
        ' Filtro
        Dim lista As New Lista
        Dim rsLista As DataTable
        Dim regLista As Syncfusion.Grouping.Record
        Dim myvalor As String = String.Empty
        Dim prg As New AcessoDados

        prg.ConectionString = Conection              ' Conectionstring

        Dim campo As String = Replace(Me.ActiveControl.Name, "bt_", "tb_")    ' Preparar nome campo da caixa de texto
        rsLista = prg.DataTable_Get(Me.ActiveControl.Tag)                     ' Execucao do select para o datatable

        rsLista.TableName = "Lista"                 ' Nome da tabela
        lista.Titulo = ""
        ' Tamanho da janela
        lista.LarguraDaJanela = 650
        ' Preencher a lista
        lista.Lista_Prepara(rsLista)
        ' The key column stays in the data so it can be read back below, but it is hidden from the
        ' user.
        lista.Grelha.TableDescriptor.VisibleColumns.Remove("mykey")
        ' Mandar para o ecra
        regLista = lista.Lista_Mostra()                      ' Executar

        ' Buscar valor
        Try
            ' If no record comes back or mykey has no value, the call throws, the exception is
            ' swallowed and the empty string clears the target box.
            myvalor = regLista.GetValue("mykey").ToString
        Catch ex As Exception
            myvalor = ""
        End Try

        ' Devolver para o formulario
        For Each obj As Object In Me.Controls
            ' Only direct children of the form that are plain TextBox controls are searched, so
            ' the tb_ named combo boxes are never filled here. The loop stops at the first name
            ' match.
            If TypeName(obj) = "TextBox" Then
                If obj.Name = campo Then
                    obj.Text = myvalor
                    Return
                End If
            End If
        Next
    End Sub

    ' Criar campos
    Public Function CriarCampos(ByVal sTitulo As String, ByVal sNome As String, ByVal iTipo As TipoCampo,
                                ByVal sTexto As String, ByVal sTexto1 As String, ByVal sLista As String, ByVal sLista1 As String) As Object

        ' Picks the controls for one logical field. A range puts two sets of label, box and
        ' optional button on the same row. The second set uses the right-hand positions and a _1
        ' name suffix.
        Select Case iTipo
            Case TipoCampo.tx_TextBox
                CriarLabel(sTitulo, sNome)
                CriarTXT(sTitulo, sNome, 0, sTexto)
                If sLista <> "" Then CriarBotao(sTitulo, 0, sLista)
            Case TipoCampo.tx_TextBoxRange
                CriarLabel(sTitulo, sNome & " de ", 0)
                CriarTXT(sTitulo, sNome, 0, sTexto)
                If sLista <> "" Then CriarBotao(sTitulo, 0, sLista)
                CriarLabel(sTitulo & "_1", "  até ", 1)
                CriarTXT(sTitulo & "_1", "", 1, sTexto1)
                If sLista1 <> "" Then CriarBotao(sTitulo & "_1", 1, sLista1)
            Case TipoCampo.Data
                CriarLabel(sTitulo, sNome)
                CriarData(sTitulo, sNome, 0, sTexto)
            Case TipoCampo.DataReange
            Case TipoCampo.Lista
            Case TipoCampo.Logico
            Case TipoCampo.Combo
        End Select
        ' Each call advances one row, including a range, because both halves share a row. The
        ' Criar helpers called above do not move the row themselves.
        LinhaNumero += 1
        Return True
    End Function

    ' Criar combo 
    Public Function CriarCombo(ByVal sTitulo As String, ByVal sNome As String, ByVal lLista As List(Of String)) As Boolean

        ' Unlike the helpers used by CriarCampos, this adds no label and advances the row itself,
        ' so a combo takes a row of its own.
        Dim cmb As New ComboBox

        ' Nome do comboBox
        Try
            cmb.Name = "tb_" & sTitulo
            cmb.Top = LinhaNumero * AlturaEntreCampos
            cmb.Width = txt_width
            cmb.DataSource = lLista
            cmb.Left = txt_left
            Me.Controls.Add(cmb)
            LinhaNumero += 1
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Emissor de Mapas")
            Return False
        End Try
    End Function

    ' Criar Label (texto em cima da caixa de texto)
    Public Function CriarLabel(ByVal sTitulo As String, ByVal sNome As String,
                               Optional ByVal iPosicao As Integer = 0) As Boolean

        Dim lb As New Label

        Try
            lb.Name = "lb_" & sTitulo
            lb.Top = LinhaNumero * AlturaEntreCampos
            ' Mid drops the first two characters of the caption, so "  até " shows as "até ".
            lb.Text = Mid(sNome, 3)
            lb.Width = lb_width
            lb.BorderStyle = BorderStyle.None
            lb.Tag = sTitulo

            Me.Controls.Add(lb)

            ' Position 0 is the left column at x=10, 100 wide. Position 1 sits between the two
            ' text boxes at x=250, 30 wide.
            Select Case iPosicao
                Case 0
                    lb.Left = lb_left
                Case 1
                    lb.Left = lb1_left
                    lb.Width = lb1_width
            End Select
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Emissor de Mapas")
            Return False
        End Try
    End Function

    ' Adicionar sujeito
    Private Sub add_subject()

    End Sub

    Private Sub bt_conf_Click(sender As Object, e As EventArgs) Handles bt_conf.Click

    End Sub

    ' Saida para o ECRA
    Private Sub bt_Ecran_Click(sender As Object, e As EventArgs) Handles bt_Ecran.Click
        ' The caller reads saida as the destination, -1 to leave. Hide keeps the form and its
        ' fields alive to be read.
        saida = Cristal2013.TipoDestino.Ecran
        Me.Hide()
    End Sub

    ' Saida para o EXCEL
    Private Sub bt_Excel_Click(sender As Object, e As EventArgs) Handles bt_Excel.Click
        saida = Cristal2013.TipoDestino.Excell
        Me.Hide()
    End Sub

    ' Saida para a IMPRESSORA
    Private Sub bt_Impressora_Click(sender As Object, e As EventArgs) Handles bt_Impressora.Click
        saida = Cristal2013.TipoDestino.Impressora
        Me.Hide()
    End Sub

    ' Saida para o PDF
    Private Sub bt_Pdf_Click(sender As Object, e As EventArgs) Handles bt_Pdf.Click
        saida = Cristal2013.TipoDestino.Pdf
        Me.Hide()
    End Sub

    ' Saida do programa
    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        saida = -1
        Me.Hide()
    End Sub

    ' Saida para o WORD
    Private Sub bt_Word_Click(sender As Object, e As EventArgs) Handles bt_Word.Click
        saida = Cristal2013.TipoDestino.Word
        Me.Hide()
    End Sub

    Private Function CriarBotao(ByVal sTitulo As String, ByVal iPosicao As Integer, ByVal sSql As String) As Boolean
        Dim bt As New Button


        ' All lookup buttons share one handler, which tells them apart through ActiveControl.
        AddHandler bt.Click, AddressOf ClickBotoes

        Try
            bt.Name = "bt_" & sTitulo
            ' Placed one pixel above the top of the text box on the same row.
            bt.Top = (LinhaNumero * AlturaEntreCampos) - 1
            bt.Left = bt_left
            bt.Height = bt_Height
            bt.Width = bt_width
            bt.Text = "..."
            ' The query that ClickBotoes runs to fill the pick list.
            bt.Tag = sSql

            Me.Controls.Add(bt)
            Select Case iPosicao
                Case 0
                    bt.Left = bt_left
                Case 1
                    bt.Left = bt1_left
            End Select
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Emissor de Mapas")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The next row to place controls on. Starting at 1 puts the first row at y=30 and the second
    ''' at y=60.
    ''' </summary>
    Private Property LinhaNumero As Integer = 1

    Private Const AlturaEntreCampos As Integer = 30

    ''' <summary>
    ''' Column layout: the left set has the label at 10–110, the box at 120–220 and the button at
    ''' 220–244. The right set has the label at 250–280, the box at 290–390 and the button at
    ''' 390–414.
    ''' </summary>
    Private Const bt_Height = 22
    Private Const bt_left = 220
    Private Const bt_width = 24

    Private Const bt1_left = 390
    Private Const lb_left = 10

    Private Const lb_width = 100

    Private Const lb1_left = 250
    Private Const lb1_width = 30
    Private Const txt_left = 120
    Private Const txt_width = 100
    Private Const txt1_left = 290

    ' Criar Data
    Private Function CriarData(ByVal sTitulo As String, ByVal sNome As String,
                               ByVal iposicao As Integer, ByVal sTexto As String) As Boolean
        Dim dt As New DateTimePicker

        Try
            dt.Name = "dt_" & sTitulo
            dt.Top = LinhaNumero * AlturaEntreCampos
            dt.Format = DateTimePickerFormat.Short
            ' If the text is not a date the picker accepts, the exception skips Controls.Add, so
            ' no picker is added and False is returned.
            dt.Text = sTexto
            dt.Width = txt_width

            Me.Controls.Add(dt)

            Select Case iposicao
                Case 0
                    dt.Left = txt_left
                Case 1
                    dt.Left = txt1_left
            End Select
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Emissor de Mapas")
            Return False
        End Try
    End Function

    ' Criar texto
    Private Function CriarTXT(ByVal sTitulo As String, ByVal sNome As String,
                              ByVal iposicao As Integer, ByVal sTexto As String) As Boolean
        Dim tb As New TextBox

        Try
            ' Uses the same tb_ prefix that ClickBotoes builds from the button name, which is how
            ' a lookup finds its box.
            tb.Name = "tb_" & sTitulo
            tb.Top = LinhaNumero * AlturaEntreCampos
            tb.Width = txt_width
            tb.Text = sTexto
            tb.BorderStyle = BorderStyle.Fixed3D

            Me.Controls.Add(tb)
            Select Case iposicao
                Case 0
                    tb.Left = txt_left
                Case 1
                    tb.Left = txt1_left
            End Select
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Emissor de Mapas")
            Return False
        End Try
    End Function

    ' Saida
    Public saida As Integer

    Private Sub FrmMapaPedidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form on the primary screen's working area. The division gives a Double that
        ' is rounded into the Integer position, e.g. (1920 - 600) / 2 = 660.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
    End Sub

    Private Sub FrmMapaPedidos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        PainelBotoes.Left = 0
        ' Keeps the button panel pinned to the bottom edge at full client width whenever the form
        ' is resized.
        PainelBotoes.Top = Me.ClientSize.Height - PainelBotoes.Height
        PainelBotoes.Width = Me.ClientSize.Width
    End Sub

    ''' <summary>
    ''' Field kinds accepted by CriarCampos, numbered from 1.
    ''' </summary>
    Enum TipoCampo
        tx_TextBox = 1
        tx_TextBoxRange = 2
        nu_TextBox = 3
        nu_TextBoxRange = 4
        Data = 5
        DataReange = 6
        Lista = 7
        Logico = 8
        Combo = 9
    End Enum

End Class
