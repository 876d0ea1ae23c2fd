' Runs a per-machine licence check against a SQL Server database. VerificaLicenca reads the CPU,
' motherboard and C: volume identifiers through WMI, logs the access, and then either revalidates
' an already registered machine or, for an unknown one, asks for a licensing password and
' registers the machine under the matching licence. A machine is registered only if its licence
' has a free seat and is not past its validity date. The hardware ids and Aplicacao are kept in
' fields that every later query reads, so Aplicacao must be set and VerificaLicenca run before
' Info. Failures leave their reason in Mensagem.
Imports System.Management
Imports System.Net


Public Class Licenca

#Region "Variaveis Públicas"
    ''' <summary>
    ''' Every database call in this class connects with this string; the environment variable
    ''' GERAL_LICENCA_LIGACAO, where set, gives it instead.
    ''' </summary>
    Private Shared ReadOnly Lig As String = If(Environment.GetEnvironmentVariable("GERAL_LICENCA_LIGACAO"), "Data Source=203.0.113.10;Initial Catalog=isiLic;Persist Security Info=True;User ID=sa;Password=<password>")

    Private myCliente As String
    ''' <summary>
    ''' Application code given through Aplicacao; the access log, registration and verification
    ''' queries all filter on it as Aplicacao_Id.
    ''' </summary>
    Private myCodigoAplicacao As Integer
    ''' <summary>
    ''' CPU, motherboard and disk identifiers captured by VerificaLicenca; each falls back to the
    ''' host name when its WMI query throws, and all three must match one isi_Equipamentos row for
    ''' the machine to count as registered.
    ''' </summary>
    Private myCpuId As String

    Private myDataValidade As String
    Private myDistribuidor As String
    Private myHdId As String
    ''' <summary>
    ''' Reason for the last failed check or registration; RegistarEquipamento clears it on success,
    ''' while the other success paths leave it as it was.
    ''' </summary>
    Private myMensagem As String = String.Empty
    Private myModulos As String
    Private myMotherBoardId As Object
    Private myPostos As String
    Private mySenha As String = String.Empty
    Private mySenhaContinuar As Boolean = False
    Private myVersao As String
    ''' <summary>
    ''' Version given by the caller; it is stored in each access row and compared against the
    ''' application's recorded latest version.
    ''' </summary>
    Private myVersaoApp As String

#End Region

#Region "Eventos"
    Public Event PedeSenha As EventHandler
#End Region

#Region "Propriedades"

    Public WriteOnly Property Aplicacao() As Integer
        Set(ByVal value As Integer)
            myCodigoAplicacao = value
        End Set
    End Property

    Public ReadOnly Property Cliente() As String
        Get
            Return myCliente
        End Get
    End Property

    Public ReadOnly Property DataValidade() As String
        Get
            Return myDataValidade
        End Get
    End Property

    Public ReadOnly Property Distribuidor() As String
        Get
            Return myDistribuidor
        End Get
    End Property

    Public ReadOnly Property Mensagem() As String
        Get
            Return myMensagem
        End Get
    End Property

    Public ReadOnly Property Modulos() As String
        Get
            Return myModulos
        End Get
    End Property

    Public Property NomeDaLicenca() As Integer
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public ReadOnly Property Postos() As String
        Get
            Return myPostos
        End Get
    End Property

    Public Property Senha() As String
        Get
            Return mySenha
        End Get
        Set(ByVal value As String)
            mySenha = value
        End Set
    End Property

    Public Property SenhaAccao() As Boolean
        Get
            Return mySenhaContinuar
        End Get
        Set(ByVal value As Boolean)
            mySenhaContinuar = value
        End Set
    End Property

    Public ReadOnly Property Versao() As String
        Get
            Return myVersao
        End Get

    End Property

    Public WriteOnly Property VersaoApp() As String
        Set(ByVal value As String)
            myVersaoApp = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reads the current machine's licence details by joining its equipment row to the licence,
    ''' client and distributor tables. It uses the hardware ids that VerificaLicenca fills. On
    ''' success the first row fills Versao, Postos, DataValidade, Modulos, Cliente and Distribuidor,
    ''' read by position in the SELECT order. With no row it sets Mensagem and returns False.
    ''' </summary>
    Public Function Info() As Boolean
        Dim myStrSql As String = String.Empty
        Dim myDt As DataTable
        Dim myResultado As Boolean = False
        Dim DBAcessoDados As New AcessoDados
        myStrSql = "SELECT isi_Licenca.Licenca_Versao AS Versao, "
        myStrSql &= " isi_Licenca.Licenca_NPostos AS NumeroPostos, "
        myStrSql &= " isi_Licenca.Licenca_DataValidade AS DataValidade, "
        myStrSql &= " isi_Licenca.Licenca_Modulos AS Modulos, "
        myStrSql &= " isi_Cliente.Cliente_Nome, "
        myStrSql &= " isi_Distribuidores.Distribuidor_Nome"
        myStrSql &= " From isi_Equipamentos INNER JOIN" &
            " isi_Licenca ON isi_Equipamentos.Licenca_Id = isi_Licenca.Licenca_Id AND isi_Equipamentos.Aplicacao_Id = isi_Licenca.Aplicacao_Id INNER JOIN" &
            " isi_Cliente ON isi_Licenca.Cliente_Id = isi_Cliente.Cliente_Id INNER JOIN" &
            " isi_Distribuidores ON isi_Licenca.Dist_Id = isi_Distribuidores.Distribuidor_Id"

        myStrSql &= " WHERE  "

        myStrSql &= " (isi_Equipamentos.Aplicacao_Id = 5) "
        myStrSql &= " And (isi_Equipamentos.Equipamento_Processador_SerialNumber = N'" & ParaSql(myCpuId) & "') "

        myStrSql &= " And (isi_Equipamentos.Equipamento_MotherBoard_SerialNumber = N'" & ParaSql(myMotherBoardId) & "') "
        myStrSql &= " and (isi_Equipamentos.Equipamento_Disco_SerialNumber = N'" & ParaSql(myHdId) & "')"
        DBAcessoDados.ConectionString = Lig

        myDt = DBAcessoDados.DataTable_Get(myStrSql)
        If myDt.Rows.Count = 0 Then
            myResultado = False
            myMensagem = "Não foi possivel encontrar a licença."
        Else
            myResultado = True
            myVersao = myDt.Rows(0).Item(0)
            myPostos = myDt.Rows(0).Item(1)
            myDataValidade = myDt.Rows(0).Item(2)
            myModulos = myDt.Rows(0).Item(3)
            myCliente = myDt.Rows(0).Item(4)
            myDistribuidor = myDt.Rows(0).Item(5)
        End If
        myDt = Nothing
        Return myResultado
    End Function

    ''' <summary>
    ''' Entry point: reads the three hardware ids first, because GravaAcesso and Verifica both build
    ''' their SQL from them, then logs the access and decides through Verifica. The logging result
    ''' is ignored, so a failed log write does not stop the check.
    ''' </summary>
    Public Function VerificaLicenca() As Boolean

        '-Obtem Id do processador
        myCpuId = GetCPUId()
        '-Obtem Id da mother board
        myMotherBoardId = GetMotherBoard()
        '-Obtem Id do hd
        myHdId = GetHDSerial()

        GravaAcesso()
        VerificaLicenca = Verifica()
    End Function

#Region "Funções Privadas"
    ''' <summary>
    ''' Counts the machines already registered under the licence for this application. COUNT over
    ''' the motherboard column skips rows where that column is NULL. The caller adds one for the
    ''' machine being registered.
    ''' </summary>
    Private Function ContaQuantosPostos(ByVal licencaId As Integer) As Integer

        Dim myStrSql As String = String.Empty
        Dim myDt As DataTable

        myStrSql = "SELECT COUNT(Equipamento_MotherBoard_SerialNumber) FROM isi_Equipamentos WHERE (Aplicacao_Id = " & myCodigoAplicacao & ") AND (Licenca_Id = " & licencaId & ")"
        Dim AD As New AcessoDados
        AD.ConectionString = Lig
        myDt = AD.DataTable_Get(myStrSql)
        Return CInt(myDt.Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Keeps the ProcessorId of the first processor instance that yields a non-empty value and
    ''' ignores later ones once it has one. Any WMI error, including a ProcessorId with no value,
    ''' returns the host name instead.
    ''' </summary>
    Private Function GetCPUId() As String
        Try
            Dim mc As New ManagementClass("Win32_Processor"), myProcessorId As String = String.Empty, k As String
            Dim moc As ManagementObjectCollection = mc.GetInstances
            Dim mo As ManagementObject

            For Each mo In moc
                If myProcessorId = String.Empty Then
                    myProcessorId = mo.Properties("ProcessorId").Value.ToString
                End If
            Next
            Return myProcessorId
        Catch ex As Exception
            Return Dns.GetHostName
        End Try
    End Function

    ''' <summary>
    ''' Uses the volume serial of drive C:, not a physical disk serial. Any failure, such as there
    ''' being no C: volume, returns the host name.
    ''' </summary>
    Private Function GetHDSerial() As String
        Try
            Dim disk As New ManagementObject("Win32_LogicalDisk.DeviceID=""C:""")
            Return disk.Properties("VolumeSerialNumber").Value.ToString
        Catch ex As Exception
            Return Dns.GetHostName
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-blank base-board SerialNumber. If every value is blank it returns the
    ''' last one read, and with no instances it returns the empty string. Errors fall back to the
    ''' host name.
    ''' </summary>
    Private Function GetMotherBoard() As String
        Try
            Dim oMos As ManagementObjectSearcher = New ManagementObjectSearcher("Select * From Win32_BaseBoard")
            Dim myId As String = String.Empty
            For Each oid As Object In oMos.Get()
                myId = oid("SerialNumber").ToString
                If Trim(myId) > "" Then
                    Exit For
                End If
            Next
            Return myId
        Catch ex As Exception
            Return Dns.GetHostName
        End Try

    End Function

    Private Function GetNomeMaquina() As String
        Return Dns.GetHostName
    End Function

    Private Function GetVersaoOS() As String
        Return My.Computer.Info.OSFullName.ToString
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example ab'c
    ''' becomes ab''c.
    ''' </summary>
    Private Shared Function ParaSql(ByVal valor As Object) As String
        Return Replace(CStr(valor), "'", "''")
    End Function

    ''' <summary>
    ''' Writes one isi_Acesso row per check, then raises the application's recorded latest version.
    ''' The returned value comes from the second statement, because it overwrites the insert's
    ''' result. Any exception yields False.
    ''' </summary>
    Private Function GravaAcesso() As Boolean
        Dim myStrSql As String = String.Empty

        Dim AD As New AcessoDados
        AD.ConectionString = Lig

        Try
            myStrSql = "INSERT INTO dbo.isi_Acesso "
            myStrSql &= " (Acesso_Processador_SerialNumber, Acesso_MotherBoard_SerialNumber, Acesso_Disco_SerialNumber, Acesso_Data, Aplicacao_Id, Acesso_Versao, Acesso_VersaoOS)"
            myStrSql &= " VALUES(N'" & ParaSql(myCpuId) & "',"
            myStrSql &= " N'" & ParaSql(myMotherBoardId) & "',"
            myStrSql &= " N'" & ParaSql(myHdId) & "',"
            ' Date parts are joined without zero padding (hour 9 and minute 5 give 9:5), and the
            ' server parses the result through CONVERT style 102.
            myStrSql &= " CONVERT(DATETIME, '" & Now.Year & "-" & Now.Month & "-" & Now.Day & " " & Now.Hour & ":" & Now.Minute & ":" & Now.Second & "', 102), "
            myStrSql &= myCodigoAplicacao & ", "
            myStrSql &= " N'" & ParaSql(myVersaoApp) & "', '" & ParaSql(GetVersaoOS()) & "')"
            GravaAcesso = AD.ExecutaSql(myStrSql)

            myStrSql = "UPDATE isi_Aplicacao "
            myStrSql &= " SET Aplicacao_UltimaVersao = N'" & ParaSql(myVersaoApp) & "' "
            myStrSql &= " WHERE  (Aplicacao_Id =" & myCodigoAplicacao & ") "
            ' The update applies only when the new version text sorts above the stored one, with
            ' NULL counting as empty, so an older client never lowers it. The comparison is
            ' textual, character by character.
            myStrSql &= " And ('" & ParaSql(myVersaoApp) & "' > COALESCE (Aplicacao_UltimaVersao, ''))"
            GravaAcesso = AD.ExecutaSql(myStrSql)
        Catch ex As Exception
            GravaAcesso = False
        End Try
        AD = Nothing
        Return GravaAcesso
    End Function

    ''' <summary>
    ''' Registers an unknown machine. It prompts for the licensing password and looks up this
    ''' application's licence with that password. It refuses when the seat limit would be exceeded
    ''' or the validity date has passed, and otherwise inserts the machine into isi_Equipamentos.
    ''' Each refusal sets Mensagem and returns False.
    ''' </summary>
    Private Function RegistarEquipamento() As Boolean
        Dim myStrSql As String = String.Empty
        Dim mySenha As String = String.Empty
        Dim myDataTable As DataTable
        Dim NumeroPostos As Integer = 0
        Dim NPostos As Integer

        mySenha = InputBox("Introduza  senha de Licenciamento", "Licenciamento")
        '1 - pede senha
        If mySenha.Trim = "" Then
            myMensagem = "Nao foi introduzida a senha de licenciamento"
            Return False
        End If
        myStrSql = "Select Licenca_Id, Licenca_Versao, Licenca_NPostos, Licenca_DataValidade"
        myStrSql &= " FROM isi_Licenca WHERE   (Aplicacao_Id = " & myCodigoAplicacao & ")"
        myStrSql &= " And (Licenca_Senha = N'" & ParaSql(mySenha.Trim) & "')"

        Dim AD As New AcessoDados
        AD.ConectionString = Lig

        myDataTable = AD.DataTable_Get(myStrSql)
        If myDataTable.Rows.Count = 0 Then
            myMensagem = "Licença indicada não existe."
            Return False
        End If
        ' Counts the existing machines plus this one: a 3-seat licence with 3 machines gives 4 > 3
        ' and is refused, while 2 machines give 3 and pass.
        NPostos = ContaQuantosPostos(CInt(myDataTable.Rows(0).Item("Licenca_Id"))) + 1
        NumeroPostos = CInt(myDataTable.Rows(0).Item("Licenca_NPostos"))
        If NPostos > NumeroPostos Then
            myMensagem = "Número de postos ultapassado."
            Return False

        End If
        Dim myValidade As DateTime
        myValidade = CDate(myDataTable.Rows(0).Item("Licenca_DataValidade"))
        ' A validity value stored without a time part means midnight, so the licence is refused as
        ' soon as that day starts.
        If Now > myValidade Then
            myMensagem = "Data de validade ultrapassada."
            Return False

        End If
        myStrSql = "INSERT INTO isi_Equipamentos (Aplicacao_Id,Licenca_Id, Equipamento_MotherBoard_SerialNumber, Equipamento_Processador_SerialNumber, Equipamento_Disco_SerialNumber, Equipamento_NomeMaquina)"
        myStrSql &= " VALUES   "
        myStrSql &= "(" & myCodigoAplicacao & ","
        myStrSql &= myDataTable.Rows(0).Item("Licenca_Id") & ", "
        myStrSql &= "N'" & ParaSql(myMotherBoardId) & "', " & " N'" & ParaSql(myCpuId) & "', N'" & ParaSql(myHdId) & "','" & ParaSql(GetNomeMaquina) & "')"
        ' The insert's result is not checked; True is returned once it has run.
        AD.ExecutaSql(myStrSql)
        AD = Nothing
        myMensagem = ""
        Return True
    End Function

    ''' <summary>
    ''' Looks the machine up by application and all three ids. An unknown machine goes to
    ''' registration. A known one only has its licence revalidated, using the Licenca_Id of the
    ''' first matching row.
    ''' </summary>
    Private Function Verifica() As Boolean
        Dim myStrSql As String = String.Empty
        Dim myDt As DataTable
        Dim AD As New AcessoDados
        AD.ConectionString = Lig
        myStrSql = "SELECT Licenca_Id FROM isi_Equipamentos "
        myStrSql &= " WHERE (Aplicacao_Id =" & myCodigoAplicacao & ") And "
        myStrSql &= " ((Equipamento_Processador_SerialNumber = N'" & ParaSql(myCpuId) & "') "
        myStrSql &= " and "
        myStrSql &= " (Equipamento_MotherBoard_SerialNumber = N'" & ParaSql(myMotherBoardId) & "') "
        myStrSql &= " And "
        myStrSql &= "  (Equipamento_Disco_SerialNumber = N'" & ParaSql(myHdId) & "'))"
        myDt = AD.DataTable_Get(myStrSql)
        If myDt.Rows.Count = 0 Then
            Verifica = RegistarEquipamento()
        Else
            Verifica = VerificarLicenca(CInt(myDt.Rows(0)(0)))
        End If
    End Function

    ''' <summary>
    ''' Rechecks an already registered machine: the licence must still exist for this application
    ''' and be within its validity date. The seat count is not checked here, since the machine
    ''' already holds a seat.
    ''' </summary>
    Private Function VerificarLicenca(ByVal LicencaId As Integer) As Boolean
        Dim myStrSql As String = String.Empty
        myStrSql = "SELECT Licenca_Id, Licenca_Versao, Licenca_NPostos, Licenca_DataValidade FROM isi_Licenca WHERE   (Aplicacao_Id = " & myCodigoAplicacao & ") AND (Licenca_Id = " & LicencaId & ")"
        Dim AD As New AcessoDados
        AD.ConectionString = Lig
        Dim myDataTable = AD.DataTable_Get(myStrSql)

        If myDataTable.Rows.Count = 0 Then
            myMensagem = "Licença indicada não existe."
            Return False
        End If
        Dim myValidade As DateTime
        myValidade = CDate(myDataTable.Rows(0).Item("Licenca_DataValidade"))
        If Now > myValidade Then
            myMensagem = "Data de validade ultrapassada."
            Return False

        End If
        Return True
    End Function

#End Region

End Class
