Imports System.Data.SqlClient
Imports System.IO
Imports System.Management

''' <summary>
''' Helpers for SQL settings kept in an ini file under the SQL section: the password is stored
''' shifted by Encripta and restored by Desencripta, and the reader methods build a SQL-login
''' connection string from the four keys.
''' </summary>
Public Class Base
    'Rotinas necessárias para encriptação de senhas das bases de dados SQL'
    Public Function Desencripta(ByVal Texto As String) As String


        Dim SInput As String = String.Empty
        Dim strEtapa As String = String.Empty
        Dim myOutput As String = String.Empty
        Dim intIndex As Integer = 0

        SInput = Texto
        intIndex = Len(Texto)

        Try
            For intAsciIndex As Integer = 1 To intIndex
                strEtapa = Mid(SInput, intAsciIndex, 1)
                strEtapa = Asc(strEtapa)
                strEtapa = strEtapa - 10 + 5
                strEtapa = Chr(strEtapa)

                strEtapa = Asc(strEtapa)
                strEtapa = strEtapa - 10 + 2
                strEtapa = Chr(strEtapa)
                myOutput = myOutput + strEtapa
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Encripta")
        End Try

        Return myOutput
    End Function
    ''' <summary>
    ''' Raises each character code by 5 and then by 8, so "A" (65) becomes 70 and then 78, "N".
    ''' Valor is reused for the character, its code and the shifted character through implicit
    ''' conversions, and the result accumulates in the function name, so an exception returns the
    ''' part built so far.
    ''' </summary>
    Public Function Encripta(ByVal Valor As String) As String
        Dim Ello As String
        Dim indice As Integer

        '---Obtem as letras da string'
        indice = Len(Valor)
        Encripta = ""
        Ello = Valor

        Try
            For i = 1 To indice
                Valor = Mid(Ello, i, 1)
                Valor = Asc(Valor)
                Valor = Valor + 10 - 5
                Valor = Chr(Valor)

                Valor = Asc(Valor)
                Valor = Valor + 10 - 2
                Valor = Chr(Valor)
                Encripta = Encripta + Valor
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Desencripta")
        End Try
    End Function
    ''' <summary>
    ''' Returns True only for nine digits whose first is 1, 2, 3, 5, 6, 8 or 9 and whose last equals
    ''' the mod 11 check digit of the first eight; Nothing or empty input gives False.
    ''' </summary>
    Public Function VerificaNIF(ByVal sNIF As String) As Boolean

        Dim iT As Integer = 0
        Dim indice As Integer
        Dim iVal As Integer
        Dim sDig As Integer
        Dim sVal As Boolean

        sVal = False
        iT = 0
        iVal = 0
        indice = 0
        If Len(sNIF) = 0 Then
            Return sVal
        ElseIf sNIF.Length <> 9 Then
            Return sVal
        ElseIf Not sNIF Like "#########" Then
            Return sVal
        ElseIf InStr("1235689", Left(sNIF, 1)) = 0 Then
            Return sVal
        End If

        indice = 1
        ' Weights run from 9 down to 2 over digits 1 to 8, leaving the ninth as the check digit;
        ' for "123456789" the sum is 9+16+21+24+25+24+21+16 = 156.
        Do Until indice = 9
            iT = iT + (Val(Mid(sNIF, indice, 1)) * (10 - indice))
            indice += 1
        Loop
        iT = iT Mod 11
        ' Remainder 0 or 1 gives check digit 0, any other r gives 11 - r; 156 Mod 11 = 2, so 9 is
        ' expected and "123456789" passes.
        Select Case iT
            Case 0, 1
                iT = 0
            Case Else
                iT = 11 - iT
        End Select
        sDig = CInt(Right(sNIF, 1))
        Select Case iT
            Case sDig
                sVal = True
            Case Else
                sVal = False
        End Select
        Return sVal
    End Function
    ''' <summary>
    ''' Função que constroi a connectionstring
    ''' </summary>
    ''' <param name="FicheiroIni">Fixeiro de Configurao(Ini)</param>
    ''' <returns>Retorna uma string com a connectionstring</returns>
    Public Function ConnectionString_Get(ByVal FicheiroIni As String) As String
        Dim sServidor As String = String.Empty
        Dim sEmpresa As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPassword As String = String.Empty


        ' The stored password must have been written through Encripta, as Ligacaodados_Criar and
        ' cl_SqlConnection do, since it is run through Desencripta before use.
        Dim Setup As New ini
        Setup.FicheiroIni = FicheiroIni
        sServidor = Setup.Ler("SQL", "Servidor")
        sEmpresa = Setup.Ler("SQL", "Empresa")
        sUser = Setup.Ler("SQL", "Username")
        sPassword = Setup.Ler("SQL", "Password")
        sPassword = Desencripta(sPassword)

        Return "Data Source=" & sServidor _
                & ";Initial Catalog=" & sEmpresa.Trim _
                & ";Persist security info=True; Application Name=" & My.Application.Info.ProductName _
                & ";User ID=" & sUser.Trim & ";Password=" & sPassword.Trim
    End Function
    ''' <summary>
    ''' Abre a form de configuração do SQL
    ''' </summary>
    ''' <returns>True se configurado com sucesso Ficheiro Ini</returns>
    Public Function Ligacaodados_Criar(ByVal sFicheiroIni As String) As Boolean
        Dim NovaLigacao As frmSql
        NovaLigacao = New frmSql
        NovaLigacao.ShowDialog()
        ' Saida = -1 means the dialog was cancelled, so the file is left untouched.
        If NovaLigacao.Saida = -1 Then Return False
        Try
            Dim Ini As New ini
            Ini.FicheiroIni = sFicheiroIni
            Ini.Escrever("SQL", "Servidor", NovaLigacao.cb_Servidor.Text)
            Ini.Escrever("SQL", "Empresa", NovaLigacao.cb_BaseDeDados.Text)
            Ini.Escrever("SQL", "Username", NovaLigacao.campo_username.Text)
            ' Stored shifted so the readers in this class can restore it with Desencripta; any
            ' exception while writing returns False.
            Ini.Escrever("SQL", "Password", Encripta(NovaLigacao.campo_password.Text))
            NovaLigacao = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' True when the folder exists or is created; False only when creation throws.
    ''' </summary>
    Public Function Directoria_Criar(ByVal sPercurso As String) As Boolean
        If Not Directory.Exists(sPercurso) Then
            Try
                Directory.CreateDirectory(sPercurso)
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Throws if any of the four values, including the decrypted password, is empty, before the
    ''' ByRef arguments are set; otherwise fills them all first, so they are available even when the
    ''' test open fails and False is returned.
    ''' </summary>
    Public Function LigacaoBaseDados_Verificar(ByRef myConnectionString As String, ByRef SqlServer As String, ByRef SqlUser As String, ByRef sqlPassword As String, ByRef sqlDatabase As String) As Boolean

        Dim sSqlServer As String = String.Empty
        Dim sSqlUser As String = String.Empty
        Dim sSqlPassword As String = String.Empty
        Dim sSqlPasswordEncrypto As String = String.Empty
        Dim sDatabase As String = String.Empty

        Dim setup As New ini

        sSqlServer = setup.Ler("SQL", "Servidor")
        sSqlUser = setup.Ler("Sql", "Username")
        sSqlPasswordEncrypto = setup.Ler("Sql", "Password")
        sSqlPassword = Desencripta(sSqlPasswordEncrypto)
        sDatabase = setup.Ler("Sql", "Empresa")

        If sSqlServer = "" Or sSqlUser = "" Or sSqlPassword = "" Or sDatabase = "" Then Throw New Exception("Erro no preenchimento da configuração de ligação ao SQL")

        myConnectionString = ConstruirConnectionString(sSqlServer, sSqlUser, sSqlPassword, sDatabase)
        SqlServer = sSqlServer
        SqlUser = sSqlUser
        sqlPassword = sSqlPassword
        sqlDatabase = sDatabase
        Try
            ' One Open and Close is the whole test; Using disposes the connection even if Open
            ' throws.
            Using connection As New SqlClient.SqlConnection(myConnectionString)
                connection.Open()
                connection.Close()
            End Using
            Return (True)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same steps as LigacaoBaseDados_Verificar, with the settings read from the file named by
    ''' sPercursoIni.
    ''' </summary>
    Public Function LigacaoBaseDados(ByRef myConnectionString As String, ByRef SqlServer As String, ByRef SqlUser As String, ByRef sqlPassword As String, ByRef sqlDatabase As String, ByVal sPercursoIni As String) As Boolean

        Dim sSqlServer As String = String.Empty
        Dim sSqlUser As String = String.Empty
        Dim sSqlPassword As String = String.Empty
        Dim sSqlPasswordEncrypto As String = String.Empty
        Dim sDatabase As String = String.Empty

        Dim setup As New ini
        setup.FicheiroIni = sPercursoIni

        sSqlServer = setup.Ler("SQL", "Servidor")
        sSqlUser = setup.Ler("Sql", "Username")
        sSqlPasswordEncrypto = setup.Ler("Sql", "Password")
        sSqlPassword = Desencripta(sSqlPasswordEncrypto)
        sDatabase = setup.Ler("Sql", "Empresa")

        If sSqlServer = "" Or sSqlUser = "" Or sSqlPassword = "" Or sDatabase = "" Then Throw New Exception("Erro no preenchimento da configuração de ligação ao SQL")

        myConnectionString = ConstruirConnectionString(sSqlServer, sSqlUser, sSqlPassword, sDatabase)
        SqlServer = sSqlServer
        SqlUser = sSqlUser
        sqlPassword = sSqlPassword
        sqlDatabase = sDatabase
        Try
            Using connection As New SqlClient.SqlConnection(myConnectionString)
                connection.Open()
                connection.Close()
            End Using
            Return (True)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' All four values are trimmed, so a value of only spaces passes the empty checks in the
    ''' callers but ends up empty here.
    ''' </summary>
    Private Function ConstruirConnectionString(ByVal sServidor As String, _
                                               ByVal sUser As String, _
                                               ByVal sPassword As String, _
                                               ByVal sEmpresa As String) As String
        Return "Data Source=" & sServidor.Trim _
                & ";Initial Catalog=" & sEmpresa.Trim _
                & ";persist security info=True; Application Name=" & My.Application.Info.ProductName _
                & ";User ID=" & sUser.Trim & ";Password=" & sPassword.Trim
    End Function
    ''' <summary>
    ''' Appends LorveNo to the parent of the all-users desktop folder, creating it when missing;
    ''' returns an empty string if any step throws.
    ''' </summary>
    Public Function GetPublicLorvenoFolder() As String
        Dim sFolder As String = String.Empty
        Try
            Dim path As String = String.Empty
            path = System.IO.Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory))
            sFolder = path & "\LorveNo"
            If Directory.Exists(sFolder) Then
                Return sFolder
            Else
                Directory.CreateDirectory(sFolder)
                Return sFolder
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
