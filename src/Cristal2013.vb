' Loads a Crystal Reports template from disk and points the template's data source connections,
' and those of its subreports, at the SQL server set through the properties. It then fills the
' template's parameters and sends the result to the screen, a printer, or a PDF, Excel or Word
' file. Callers set the folder, template name, login and destination through write-only
' properties. They then call ExecutaMapa, which fills parameters without asking, or ExtraiMapa,
' which builds a prompt form from the sorted parameter names and a companion settings file and
' raises progress events. Both run load, connect, set parameters, output in that order, and every
' step shares the ReportDocument held in myMapa.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Public Class Cristal2013
    ''' <summary>
    ''' Creates the ReportDocument that every later step works on; ExisteMapa loads the template
    ''' into it on each run.
    ''' </summary>
    Sub New()
        myMapa = New ReportDocument
    End Sub

    Private myMapa As ReportDocument
    Private mySqlServidor As String
    Private mySqlUser As String
    Private mySqlPassword As String
    Private myNomeMapa As String
    ''' <summary>
    ''' Name of the companion settings file read by ConstroiJanela, derived from the template name
    ''' by NomeDoMapa.
    ''' </summary>
    Private myNomeParametros As String
    Private myJanelaMae As Object
    ''' <summary>
    ''' Output target; ExecutaMapa replaces it with the frmDestino choice when it is Pedir, and
    ''' ConstroiJanela replaces it with the prompt form's result.
    ''' </summary>
    Private myDestino As TipoDestino
    Private Const ErrosCrystal_001 As String = "O mapa indicado não existe"
    Private Const ErrosCrystal_002 As String = "Não foi possivel ligar o mapa a base de dados !"
    ''' <summary>
    ''' Rows of parameter values keyed by name, read by AtribuirParametros; filled through the
    ''' Parametros setter or by adding rows to the table the getter returns.
    ''' </summary>
    Private myMapaParametros As DataTable
    ''' <summary>
    ''' Positional values, indexed by a parameter's one-based position in AtribuirParametros or by
    ''' the two-digit prefix of its name in ConstroiJanela.
    ''' </summary>
    Public ParametrosLIvres As New List(Of String)
    ''' <summary>
    ''' Folder joined by plain concatenation to the template and settings file names, so it must end
    ''' with a path separator.
    ''' </summary>
    Private myPercursoMapa As String
    Private myImpressora As String
    Private myPodeMudarImpressora As Boolean

    Private myconection As String
    Private mySqlNomeBaseDados As String
    ''' <summary>
    ''' Parameter names in sorted order, built by OrdenarParametros and walked by ConstroiJanela to
    ''' lay out the form's fields.
    ''' </summary>
    Private myParametros() As String
    Private ReadOnly myNomeExcel As String
    Private ReadOnly myNomePdf As String

    Public WriteOnly Property Connection As String
        Set(value As String)
            myconection = value
        End Set
    End Property
    Public WriteOnly Property SqlServidor As String
        Set(value As String)
            mySqlServidor = value
        End Set
    End Property
    Public WriteOnly Property SqlNomeBaseDados As String
        Set(value As String)
            mySqlNomeBaseDados = value
        End Set
    End Property
    Public WriteOnly Property SqlUser As String
        Set(value As String)
            mySqlUser = value
        End Set
    End Property
    Public WriteOnly Property SqlPassword As String
        Set(value As String)
            mySqlPassword = value
        End Set
    End Property
    Public WriteOnly Property NomeDoMapa As String
        Set(value As String)
            myNomeMapa = value
            ' Replace compares case-sensitively here, so "Vendas.rpt" gives "Vendas.txt" while
            ' "Vendas.RPT" is left as is.
            myNomeParametros = Replace(myNomeMapa, ".rpt", ".txt")
        End Set
    End Property
    Public WriteOnly Property JanelaMae As Object
        Set(value As Object)
            myJanelaMae = value
        End Set
    End Property
    Public WriteOnly Property Destino As TipoDestino
        Set(value As TipoDestino)
            myDestino = value
        End Set
    End Property
    ''' <summary>
    ''' The getter does not return the stored table. Each call discards it, builds a new empty table
    ''' with a name column and two sets of typed value columns, then stores and returns that one.
    ''' Rows added to the returned table are the ones AtribuirParametros reads, so fetch it once,
    ''' fill it, and don't read the property again before running.
    ''' </summary>
    Public Property Parametros As DataTable
        Set(value As DataTable)
            myMapaParametros = value
        End Set
        Get
            myMapaParametros = Nothing
            myMapaParametros = New DataTable("Parametros")
            myMapaParametros.Columns.Add("Parametro", GetType(String))
            myMapaParametros.Columns.Add("vNumero", GetType(Integer))
            myMapaParametros.Columns.Add("vData", GetType(DateTime))
            myMapaParametros.Columns.Add("vTexto", GetType(String))
            myMapaParametros.Columns.Add("vBoolean", GetType(Boolean))
            myMapaParametros.Columns.Add("v1Numero", GetType(Integer))
            myMapaParametros.Columns.Add("v1Data", GetType(DateTime))
            myMapaParametros.Columns.Add("v1Texto", GetType(String))
            myMapaParametros.Columns.Add("v1Boolean", GetType(Boolean))
            Return myMapaParametros
        End Get
    End Property
    Public WriteOnly Property PercursoMapa As String
        Set(ByVal value As String)
            myPercursoMapa = value
        End Set
    End Property
    Public WriteOnly Property NomeImpressora As String
        Set(ByVal value As String)
            myImpressora = value
        End Set
    End Property
    Public WriteOnly Property PodeMudarImpressora As Boolean
        Set(value As Boolean)
            myPodeMudarImpressora = value
        End Set
    End Property
    Public Sub New(ByVal nome As String)

    End Sub

    ''' <summary>
    ''' Raised only by ExtraiMapa: Mapa_Inicia first, Mapa_Progresso before each step, and
    ''' Mapa_Termina with the outcome.
    ''' </summary>
    Public Event Mapa_Inicia()
    Public Event Mapa_Progresso(ByVal sMensagem As String)
    Public Event Mapa_Termina(ByVal bResult As Boolean)
    ''' <summary>
    ''' Runs the template without a prompt form. Each step shows its own message and returns False
    ''' to stop the chain, and any exception that escapes is shown here.
    ''' </summary>
    Public Function ExecutaMapa() As Boolean
        Try
            ' Sets the default result so that each Exit Function below reports failure.
            ExecutaMapa = False
            If ExisteMapa() = False Then Exit Function
            If LigarMapa() = False Then Exit Function
            If AtribuirParametros() = False Then Exit Function
            ' With Pedir, frmDestino picks the target. saida starts at -1; if the form leaves it
            ' there, myDestino becomes -1, which matches no case and returns False. The choice
            ' stays in the field for later runs.
            If myDestino = Cristal2013.TipoDestino.Pedir Then
                Dim fdestino As New frmDestino
                fdestino.saida = -1
                fdestino.ShowDialog()
                myDestino = fdestino.saida
                fdestino = Nothing
            End If
            Select Case myDestino
                Case TipoDestino.Ecran
                    If To_Ecran() Then Return True Else Return False
                Case TipoDestino.Impressora
                    If To_Printer() Then Return True Else Return False
                Case TipoDestino.Pdf
                    If To_PDF() Then Return True Else Return False
                Case TipoDestino.Excell
                    If To_Excell() Then Return True Else Return False
                Case TipoDestino.Word
                    If to_word() Then Return True Else Return False
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Rotina ExecutaMapa")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the template interactively. After loading and connecting, it sorts the parameter names
    ''' and builds a prompt form from them, and the target chosen on that form decides the output.
    ''' Progress text is raised before each step so that a caller can display it.
    ''' </summary>
    Public Function ExtraiMapa() As Boolean
        RaiseEvent Mapa_Inicia()
        Try
            RaiseEvent Mapa_Progresso("Abrir Mapa")
            If ExisteMapa() = False Then
                RaiseEvent Mapa_Termina(False)
                Return False
            End If
            RaiseEvent Mapa_Progresso("Ligar o mapa a base de dados")
            If LigarMapa() = False Then
                RaiseEvent Mapa_Termina(False)
                Return False
            End If
            RaiseEvent Mapa_Progresso("Ordenar parametros")
            ' Must come before ConstroiJanela, which walks the sorted names this fills.
            OrdenarParametros()
            RaiseEvent Mapa_Progresso("Desenha janela")
            If ConstroiJanela() = False Then
                RaiseEvent Mapa_Termina(False)
                Return False
            End If
            ' myDestino now holds the target returned by the prompt form, which can differ from
            ' the one set through Destino.
            RaiseEvent Mapa_Progresso("Extrair mapa")
            Select Case myDestino
                Case TipoDestino.Ecran
                    If To_Ecran() Then
                        RaiseEvent Mapa_Progresso("")
                        RaiseEvent Mapa_Termina(True)
                        Return True
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                Case TipoDestino.Impressora
                    If To_Printer() Then
                        RaiseEvent Mapa_Progresso("")
                        RaiseEvent Mapa_Termina(True)
                        Return True
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                Case TipoDestino.Pdf
                    If To_PDF() Then
                        RaiseEvent Mapa_Progresso("")
                        RaiseEvent Mapa_Termina(True)
                        Return True
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                Case TipoDestino.Excell
                    If To_Excell() Then
                        RaiseEvent Mapa_Progresso("")
                        RaiseEvent Mapa_Termina(True)
                        Return True
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                Case TipoDestino.Word
                    If to_word() Then
                        RaiseEvent Mapa_Progresso("")
                        RaiseEvent Mapa_Termina(True)
                        Return True
                    Else
                        RaiseEvent Mapa_Termina(False)
                        Return False
                    End If
                ' A target outside the enum returns False here without raising Mapa_Termina.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ' Exceptions the steps don't catch themselves end here with Mapa_Termina(False). One
            ' example is a parameter name without a two-digit prefix in ConstroiJanela.
            MsgBox(ex.Message)
            RaiseEvent Mapa_Progresso(ex.Message)
            RaiseEvent Mapa_Termina(False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills every parameter of the loaded template without asking the user, using the
    ''' free-parameter list, the Parametros table or fixed values. It returns False after an
    ''' exception has been shown.
    ''' </summary>
    Private Function AtribuirParametros() As Boolean
        ' One-based position of the current parameter among all of the template's fields, used as
        ' the index into ParametrosLIvres.
        Dim I As Integer = 0
        Try
            For Each parameterField As ParameterField In myMapa.ParameterFields
                I += 1
                Dim dr() As DataRow
                Try
                    ' Matches rows by the upper-cased parameter name. If the table was never set
                    ' or the filter expression can't be parsed, dr is left Nothing.
                    dr = myMapaParametros.Select("Parametro=" & "'" & parameterField.Name.ToUpper & "' ")
                Catch ex As Exception
                    dr = Nothing
                End Try
                Select Case parameterField.ParameterValueType
                    Case ParameterValueKind.NumberParameter
                        ' Number ranges get fixed values: 100 when multiple values are allowed,
                        ' otherwise the inclusive range 0 to 100.
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                            If parameterField.EnableAllowMultipleValue = True Then
                                parameterField.CurrentValues.AddValue(100.0)
                            Else
                                parameterField.CurrentValues.AddRange(0.0, 100.0, RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)
                            End If
                        ElseIf parameterField.PromptingType = DiscreteOrRangeKind.DiscreteValue Then
                            ' Takes the value at the field's one-based position, so the third
                            ' parameter reads ParametrosLIvres(3) and the list needs at least four
                            ' entries. A shorter list throws, and the whole method returns False.
                            parameterField.CurrentValues.AddValue(ParametrosLIvres(I))
                        Else
                            ' Any other prompting kind takes the vNumero of every matching row;
                            ' with dr Nothing this loop throws and the method returns False.
                            For Each row As DataRow In dr
                                parameterField.CurrentValues.AddValue(row("vNumero"))
                            Next
                        End If
                    ' Currency, boolean, date, date-time and time parameters receive fixed values
                    ' or the current moment.
                    Case ParameterValueKind.CurrencyParameter
                        parameterField.CurrentValues.AddValue(2)
                    Case ParameterValueKind.BooleanParameter
                        parameterField.CurrentValues.AddValue(True)
                    Case ParameterValueKind.DateParameter
                        parameterField.CurrentValues.AddValue(Now)
                    Case ParameterValueKind.StringParameter
                        ' String ranges receive the same fixed single-value inclusive range
                        ' whether or not multiple values are allowed.
                        If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                            If parameterField.EnableAllowMultipleValue = True Then
                                parameterField.CurrentValues.AddRange("100337120", "100337120", RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)
                            Else
                                parameterField.CurrentValues.AddRange("100337120", "100337120", RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)
                            End If
                        Else
                            ' Discrete strings get 1, 2 and 3 when several values are allowed,
                            ' otherwise 1.
                            If parameterField.EnableAllowMultipleValue = True Then
                                parameterField.CurrentValues.AddValue(1)
                                parameterField.CurrentValues.AddValue(2)
                                parameterField.CurrentValues.AddValue(3)
                            Else
                                parameterField.CurrentValues.AddValue(1)
                            End If
                        End If
                    Case ParameterValueKind.DateTimeParameter
                        parameterField.CurrentValues.AddValue(Now)
                    Case ParameterValueKind.TimeParameter
                        parameterField.CurrentValues.AddValue(Now)
                    Case Else
                        ' Other value kinds only show their kind and get no value, and the loop
                        ' moves on.
                        MsgBox("parameterField.ParameterValueType=" & parameterField.ParameterValueType)
                End Select
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Turns a settings-file default into text. The empty string stays empty, and four keywords
    ''' give dates or the year from the clock; PRIMEIRODIAMES, for example, gives day 1 of the
    ''' current month in the culture's short date format. Any other text goes to
    ''' AcessoDados.DataTable_Get on the Connection string and returns the first cell of the first
    ''' row, or empty text when there are no rows. Errors are shown and return empty text.
    ''' </summary>
    Private Function CalculaValorPorDefeito(ByVal sValor As String) As String
        Try

            Select Case sValor
                Case ""
                    CalculaValorPorDefeito = ""
                Case "PRIMEIRODIAANO"
                    CalculaValorPorDefeito = FormatDateTime(DateSerial(Now.Year, 1, 1), DateFormat.ShortDate)
                Case "PRIMEIRODIAMES"
                    CalculaValorPorDefeito = FormatDateTime(DateSerial(Now.Year, Now.Month, 1), DateFormat.ShortDate)
                Case "DATAHOJE"
                    CalculaValorPorDefeito = FormatDateTime(Date.Now, DateFormat.ShortDate)
                Case "ANO"
                    CalculaValorPorDefeito = Now.Year.ToString
                Case Else
                    Dim dt As DataTable
                    Dim oAcessoDados As New AcessoDados
                    oAcessoDados.ConectionString = myconection
                    dt = oAcessoDados.DataTable_Get(sValor)
                    If dt.Rows.Count = 0 Then Return "" Else Return dt.Rows(0).Item(0)
            End Select
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Função: CalculaValorPorDefeito")
            Return ""
        End Try


    End Function
    ''' <summary>
    ''' Builds and shows the prompt form, then copies what the user entered into the template's
    ''' parameters. Fields follow the sorted names, and each name's section in the settings file
    ''' supplies defaults (ValorPorDefeito, ValorPorDefeito1) and lists (Lista, Lista1). Returns
    ''' False when the form closes with saida still -1.
    ''' </summary>
    Private Function ConstroiJanela() As Boolean

        Dim frmMapa As New FrmMapaPedidos
        frmMapa.Conection = myconection
        If myMapa.SummaryInfo.ReportTitle Is Nothing Then
            frmMapa.Text = ""
        Else
            frmMapa.Text = myMapa.SummaryInfo.ReportTitle
        End If
        Dim dData As DateTime
        ' Fallback value for date parameters whose picker is not found.
        dData = Now.Date

        Dim sValorPorDefeito As String = String.Empty
        Dim sValorPorDefeitoAte As String = String.Empty
        Dim sLista As String = String.Empty
        Dim sLista1 As String = String.Empty
        Dim parameterField As ParameterField

        Dim iNordem As Integer

        Dim oIni As New ini
        ' The settings file sits beside the template: folder "Mapas\" and template "Vendas.rpt"
        ' give "Mapas\Vendas.txt".
        oIni.FicheiroIni = myPercursoMapa & myNomeParametros
        Dim I As Integer = 0
        For I = 0 To myParametros.Count - 1
            parameterField = myMapa.ParameterFields.Find(myParametros(I), "")
            ' The first two characters of each name must be digits. "03Cliente" gives 3, which
            ' sets both its sort position and its index into ParametrosLIvres. A name like
            ' "Cliente" makes Convert.ToInt32 throw, and ExtraiMapa's handler reports it.
            iNordem = Convert.ToInt32(Left(myParametros(I), 2))
            ' Only number, date and single-valued string parameters get a field; other kinds are
            ' left off the form.
            Select Case parameterField.ParameterValueType
                Case ParameterValueKind.NumberParameter
                    sValorPorDefeito = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito"))
                    sLista = oIni.Ler(parameterField.Name, "Lista")
                    frmMapa.CriarCampos(myParametros(I), parameterField.PromptText, FrmMapaPedidos.TipoCampo.tx_TextBox, sValorPorDefeito, "", sLista, "")
                Case ParameterValueKind.DateParameter
                    sValorPorDefeito = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito"))
                    frmMapa.CriarCampos(myParametros(I), parameterField.PromptText, FrmMapaPedidos.TipoCampo.Data, sValorPorDefeito, "", "", "")
                Case ParameterValueKind.StringParameter
                    If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                        If parameterField.EnableAllowMultipleValue = False Then
                            sValorPorDefeito = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito"))
                            sValorPorDefeitoAte = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito1"))
                            sLista = oIni.Ler(parameterField.Name, "Lista")
                            sLista1 = oIni.Ler(parameterField.Name, "Lista1")
                            frmMapa.CriarCampos(myParametros(I), parameterField.PromptText, FrmMapaPedidos.TipoCampo.tx_TextBoxRange, sValorPorDefeito, sValorPorDefeitoAte, sLista, sLista1)
                        End If
                    Else
                        If parameterField.EnableAllowMultipleValue = False Then
                            ' A single-valued string with more than one default becomes a combo
                            ' box. Without a Lista key the template's own defaults fill it.
                            ' Otherwise Lista goes to ListaDeValoresPorDefeito, with @PL@ replaced
                            ' by this parameter's free value.
                            If parameterField.DefaultValues.Count > 1 Then
                                sValorPorDefeito = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito"))
                                sLista = oIni.Ler(parameterField.Name, "Lista")
                                Dim myList As New List(Of String)

                                If sLista = "" Then
                                    For Each dv As ParameterDiscreteValue In parameterField.DefaultValues
                                        myList.Add(dv.Value)
                                    Next
                                Else
                                    myList = ListaDeValoresPorDefeito(sLista, ParametrosLIvres(iNordem).ToString)
                                End If
                                frmMapa.CriarLabel(myParametros(I), parameterField.PromptText, 0)
                                frmMapa.CriarCombo(myParametros(I), parameterField.PromptText, myList)
                                myList = Nothing
                            Else

                                sValorPorDefeito = CalculaValorPorDefeito(oIni.Ler(parameterField.Name, "ValorPorDefeito"))
                                sLista = oIni.Ler(parameterField.Name, "Lista")
                                frmMapa.CriarCampos(myParametros(I), parameterField.PromptText, FrmMapaPedidos.TipoCampo.tx_TextBox, sValorPorDefeito, "", sLista, "")
                            End If
                        End If
                    End If
            End Select
        Next
        Dim I1 As Integer = 0

        ' Sizes the form to the lowest label plus 150, so the bottom field stays visible whatever
        ' the number of parameters.
        For Each cTela As Control In frmMapa.Controls
            If TypeOf cTela Is Label Then
                If cTela.Top > I1 Then I1 = cTela.Top
            End If
        Next
        frmMapa.Height = I1 + 150
        ' -1 marks a cancelled form; any other value the form sets becomes the output target.
        frmMapa.saida = -1
        frmMapa.ShowDialog()
        If frmMapa.saida = -1 Then
            ConstroiJanela = False
            Exit Function
        End If

        Dim sValor1 As String
        Dim sValor As String

        ' Second pass, over the parameters in the template's own order, finding values by control
        ' name. Text and combo boxes use tb_ plus the name, a range's upper bound uses tb_ plus
        ' the name plus _1, and date pickers use dt_ plus the name. Controls are late-bound, so a
        ' control that isn't found just leaves an empty value.
        For Each parameterField In myMapa.ParameterFields
            sValor = ""
            sValor1 = ""
            Select Case parameterField.ParameterValueType
                Case ParameterValueKind.NumberParameter
                    If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                        If parameterField.EnableAllowMultipleValue = True Then
                            parameterField.CurrentValues.AddValue(100.0)
                        Else
                            parameterField.CurrentValues.AddRange(0.0, 100.0, RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)
                        End If
                    Else
                        ' A number whose text box is missing receives the empty string.
                        For Each ctrl As Object In frmMapa.Controls
                            If TypeName(ctrl) = "TextBox" Then
                                If ctrl.Name = "tb_" & parameterField.Name Then
                                    sValor = ctrl.text
                                    Exit For
                                End If
                            End If
                        Next
                        parameterField.CurrentValues.AddValue(sValor)
                    End If
                Case ParameterValueKind.CurrencyParameter
                    parameterField.CurrentValues.AddValue(2)
                Case ParameterValueKind.BooleanParameter
                    parameterField.CurrentValues.AddValue(True)
                Case ParameterValueKind.DateParameter
                    For Each ctrl As Object In frmMapa.Controls
                        If TypeName(ctrl) = "DateTimePicker" Then
                            If ctrl.Name = "dt_" & parameterField.Name Then
                                ' The picker's date, without the time (under Mono its Text is
                                ' always empty, so the text can't be converted). dData
                                ' is declared outside the loop, so when no picker matches, the
                                ' parameter gets today's date or the date read for an earlier
                                ' parameter.
                                dData = ctrl.Value.Date
                                Exit For
                            End If
                        End If
                    Next
                    parameterField.CurrentValues.AddValue(dData)
                Case ParameterValueKind.StringParameter
                    If parameterField.PromptingType = DiscreteOrRangeKind.RangeValue Then
                        If parameterField.EnableAllowMultipleValue = False Then
                            For Each ctrl As Object In frmMapa.Controls
                                If TypeName(ctrl) = "TextBox" Then
                                    If ctrl.Name = "tb_" & parameterField.Name Then
                                        sValor = ctrl.text
                                        Exit For
                                    End If
                                End If
                            Next
                            For Each ctrl1 As Object In frmMapa.Controls
                                If TypeName(ctrl1) = "TextBox" Then
                                    If ctrl1.Name = "tb_" & parameterField.Name & "_1" Then
                                        sValor1 = ctrl1.text
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Both bounds are inclusive, and an empty box gives an empty bound.
                            parameterField.CurrentValues.AddRange(sValor, sValor1, RangeBoundType.BoundInclusive, RangeBoundType.BoundInclusive)
                        End If
                    Else
                        ' Multi-valued strings get no field on the form and receive 1, 2 and 3
                        ' here.
                        If parameterField.EnableAllowMultipleValue = True Then
                            parameterField.CurrentValues.AddValue(1)
                            parameterField.CurrentValues.AddValue(2)
                            parameterField.CurrentValues.AddValue(3)
                        Else
                            For Each ctrl As Object In frmMapa.Controls
                                If TypeName(ctrl) = "TextBox" Then
                                    If ctrl.Name = "tb_" & parameterField.Name Then
                                        sValor = ctrl.text
                                        Exit For
                                    End If
                                ElseIf TypeName(ctrl) = "ComboBox" Then
                                    If ctrl.Name = "tb_" & parameterField.Name Then
                                        sValor = ctrl.text
                                        Exit For
                                    End If
                                End If
                            Next
                            parameterField.CurrentValues.AddValue(sValor)
                        End If
                    End If
                Case ParameterValueKind.DateTimeParameter
                    parameterField.CurrentValues.AddValue(Now)
                Case ParameterValueKind.TimeParameter
                    parameterField.CurrentValues.AddValue(Now)
                Case Else
                    MsgBox("parameterField.ParameterValueType=" & parameterField.ParameterValueType)
            End Select
        Next
        ' The form's result replaces the Destino value for this run and later ones.
        myDestino = frmMapa.saida
        frmMapa = Nothing
        ConstroiJanela = True
    End Function
    ''' <summary>
    ''' Loads the template from folder plus name; any load failure is reported as a missing template
    ''' and returns False.
    ''' </summary>
    Private Function ExisteMapa() As Boolean
        Try
            myMapa.Load(myPercursoMapa & myNomeMapa)
            Return True
        Catch ex As Exception
            MsgBox("O mapa indicado não existe(" & vbCrLf & myPercursoMapa & myNomeMapa & ") !", MsgBoxStyle.Critical)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Points every data source of the template and of each subreport at the configured server,
    ''' database and login. A missing server, or any of the four given as blank text, fails with a
    ''' message before the report is touched.
    ''' </summary>
    Private Function LigarMapa() As Boolean
        If mySqlServidor Is Nothing Then
            MsgBox(ErrosCrystal_002, MsgBoxStyle.Critical, "Cristal 2013")
            Return False
        Else
            ' Or evaluates all four operands, so a database, user or password that was never set
            ' throws here, outside the Try, and the caller's handler shows the error.
            If mySqlServidor.Trim = "" Or mySqlNomeBaseDados.Trim = "" Or mySqlUser.Trim = "" Or mySqlPassword.Trim = "" Then
                MsgBox(ErrosCrystal_002, MsgBoxStyle.Critical, "Cristal 2013")
                Return False
            End If
        End If

        Try

            For Each crTable As CrystalDecisions.Shared.IConnectionInfo In myMapa.DataSourceConnections
                crTable.SetConnection(mySqlServidor, mySqlNomeBaseDados, mySqlUser, mySqlPassword)
            Next

            Dim mySubReport As ReportDocument
            ' Subreports hold their own connection lists, so each one is set separately.
            For Each mySubReport In myMapa.Subreports
                For Each crTable As CrystalDecisions.Shared.IConnectionInfo In mySubReport.DataSourceConnections
                    crTable.SetConnection(mySqlServidor, mySqlNomeBaseDados, mySqlUser, mySqlPassword)
                Next
            Next

            Return True

        Catch ex As Exception
            MsgBox("Não foi possivel ligar o mapa a base de dados !" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Erro")
            Return False
        End Try
    End Function
    Private Function ListaDeValoresPorDefeito(ByVal sValor As String, ByVal sParametroLivre As String) As List(Of String)

        'Extrai Uma Lista de Valores Default quando definido
        Dim dt As DataTable
        Dim dr As DataRow
        Dim oLista As New List(Of String)
        Dim oAcessoDados As New AcessoDados
        oAcessoDados.ConectionString = myconection
        If InStr(sValor, "@PL@") > 0 Then
            sValor = Replace(sValor, "@PL@", sParametroLivre)
        End If
        Try
            dt = oAcessoDados.DataTable_Get(sValor)
            For Each dr In dt.Rows
                oLista.Add(dr(0).ToString)
            Next
            oAcessoDados = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
            Return oLista
        End Try

        Return oLista
    End Function
    ''' <summary>
    ''' Collects the template's parameter names and sorts them, so the numeric prefixes set the
    ''' field order: "02Data" comes before "10Cliente". A template with no parameters gives an empty
    ''' array, and ConstroiJanela adds no fields.
    ''' </summary>
    Private Sub OrdenarParametros()
        Dim parameterField As ParameterField
        Dim I As Integer = 0
        ReDim myParametros(myMapa.ParameterFields.Count - 1)
        For Each parameterField In myMapa.ParameterFields
            myParametros(I) = parameterField.Name
            I = I + 1
        Next
        Array.Sort(myParametros)
    End Sub
    ''' <summary>
    ''' Shows the report in a modeless viewer and returns at once. Unlike the export routines it
    ''' leaves the report open, because the viewer is bound to it.
    ''' </summary>
    Private Function To_Ecran() As Boolean
        Dim frmVisua As New FrmVisu
        frmVisua.WindowState = FormWindowState.Normal
        Try
            frmVisua.Cristal.ReportSource = myMapa
            If myMapa.SummaryInfo.ReportTitle Is Nothing Then
                frmVisua.Text = ""
            Else
                frmVisua.Text = myMapa.SummaryInfo.ReportTitle
            End If
            frmVisua.Show()
        Catch ex As Exception
            MsgBox("Erro ao visualizar o mapa !" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Asks for a file name and exports an Excel workbook; cancelling the dialog returns False. The
    ''' report is closed afterwards, so a new run reloads it through ExisteMapa.
    ''' </summary>
    Private Function To_Excell() As Boolean
        Try

            Dim dlg As New SaveFileDialog
            dlg.AddExtension = True
            dlg.DefaultExt = ".xlsx"
            dlg.Filter = "Ficheiro Excel|*.xlsx"
            dlg.FilterIndex = 0
            dlg.RestoreDirectory = True
            ' A report with no title gives just the extension.
            dlg.FileName = myMapa.SummaryInfo.ReportTitle & ".xlsx"

            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                myMapa.ExportToDisk(ExportFormatType.ExcelWorkbook, dlg.FileName)
                myMapa.Close()
                Return True
            End If
            Return False
        Catch ex As Exception
            MsgBox("Erro ao exportar o mapa !" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Erro")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same flow as To_Excell, exporting to PDF.
    ''' </summary>
    Private Function To_PDF() As Boolean
        Dim CrExportOptions As New ExportOptions
        Dim CrFormatTypeOptions As New PdfRtfWordFormatOptions
        Dim CrDiskFileDestinationOptions As New DiskFileDestinationOptions
        Try

            Dim dlg As New SaveFileDialog
            dlg.AddExtension = True
            dlg.DefaultExt = ".PDF"
            dlg.Filter = "Ficheiro PDF|*.PDF"
            dlg.FilterIndex = 0
            dlg.RestoreDirectory = True
            dlg.FileName = myMapa.SummaryInfo.ReportTitle & ".pdf"


            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then


                myMapa.ExportToDisk(ExportFormatType.PortableDocFormat, dlg.FileName)
                myMapa.Close()
                Return True
            End If
            Return False

        Catch ex As Exception
            MsgBox("Erro ao exportar o mapa !" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Erro")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows the print dialog and prints with the printer and page settings chosen there;
    ''' cancelling returns False. The report is closed after printing.
    ''' </summary>
    Private Function To_Printer() As Boolean


        Try
            Dim myPrintDialog As PrintDialog = New PrintDialog
            If myPrintDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return False
            Dim myPrinterSettings1 As New System.Drawing.Printing.PrinterSettings
            Dim myPageSettings As New System.Drawing.Printing.PageSettings
            ' Only the printer name is copied into the new PrinterSettings; the dialog's full
            ' settings go in through the page settings.
            myPrinterSettings1.PrinterName = myPrintDialog.PrinterSettings.PrinterName
            myPageSettings.PrinterSettings = myPrintDialog.PrinterSettings
            myMapa.PrintToPrinter(myPrinterSettings1, myPageSettings, False)
            myMapa.Close()
            Return True


        Catch ex As Exception
            MsgBox("Erro ao imprimir o mapa !" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same flow as To_Excell, exporting to a Word document.
    ''' </summary>
    Private Function to_word() As Boolean

        Try
            Dim myDialog As New SaveFileDialog()
            myDialog.AddExtension = True
            myDialog.DefaultExt = ".docx"
            myDialog.Filter = "Ficheiro Word|*.docx"
            myDialog.FilterIndex = 0
            myDialog.RestoreDirectory = True
            myDialog.FileName = myMapa.SummaryInfo.ReportTitle & ".docx"
            If myDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Debug.Print writes the time before and after the export only in debug builds,
                ' bracketing how long the export takes.
                Debug.Print(Now.Date & " " & Now.ToLongTimeString)
                myMapa.ExportToDisk(ExportFormatType.WordForWindows, myDialog.FileName)
                Debug.Print(Now.Date & " " & Now.ToLongTimeString)
                myMapa.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Erro ao exportar o mapa !" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Values stored in myDestino. The forms' saida results are assigned into it directly, and -1,
    ''' used for a cancelled form, is outside the enum.
    ''' </summary>
    Public Enum TipoDestino
        Pedir = 0
        Ecran = 1
        Impressora = 2
        Pdf = 3
        Excell = 4
        Word = 5
    End Enum
End Class
