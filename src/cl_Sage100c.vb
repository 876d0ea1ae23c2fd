''' <summary>
''' Moves five settings between a store and its callers. Ler loads each value by its key in the
''' group Grupo through an ini object, and Escrever writes each one back the same way. FicheiroIni
''' must be set before either call, because both pass it to the ini object. Only the password is
''' transformed: it is stored via Geral.Base Encripta and read back via Desencripta. An empty
''' password stays empty in both directions.
''' </summary>
Public Class cl_Sage100c
    Private myPercursoSage As String = String.Empty
    Private myPercursoLog As String = String.Empty
    Private myEmpresa As String = String.Empty
    Private myUser As String = String.Empty
    Private myPassword As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    ''' <summary>
    ''' Ler and Escrever share these group and key names. Changing one moves where both methods read
    ''' and write.
    ''' </summary>
    Private Const Grupo As String = "Api 100C"
    Private Const ChavePercWindows As String = "PercWindows"
    Private Const ChavePercLog As String = "PercLog"
    Private Const ChaveEmpresa As String = "Empresa"
    Private Const ChaveLogin As String = "Login"
    Private Const ChavePassword As String = "Password"
    Public Property PercursoSage() As String
        Get
            Return myPercursoSage
        End Get
        Set(value As String)
            myPercursoSage = value
        End Set
    End Property
    Public Property PercursoLog() As String
        Get
            Return myPercursoLog
        End Get
        Set(value As String)
            myPercursoLog = value
        End Set
    End Property
    Public Property Empresa() As String
        Get
            Return myEmpresa
        End Get
        Set(value As String)
            myEmpresa = value
        End Set
    End Property
    Public Property User() As String
        Get
            Return myUser
        End Get
        Set(value As String)
            myUser = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return myPassword
        End Get
        Set(value As String)
            myPassword = value
        End Set
    End Property
    Public WriteOnly Property FicheiroIni() As String
        Set(value As String)
            myFicheiroIni = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites all five fields from the store, so values set before the call are replaced. It
    ''' returns True on every path that completes.
    ''' </summary>
    Public Function Ler() As Boolean
        Dim MyIni As New ini
        Dim PsEncripta As String = String.Empty
        With MyIni
            .FicheiroIni = myFicheiroIni
            myPercursoSage = .Ler(Grupo, ChavePercWindows)
            myPercursoLog = .Ler(Grupo, ChavePercLog)
            myEmpresa = .Ler(Grupo, ChaveEmpresa)
            myUser = .Ler(Grupo, ChaveLogin)
            PsEncripta = .Ler(Grupo, ChavePassword)
            ' When nothing is stored, Desencripta is skipped and the password becomes empty.
            If PsEncripta.Length > 0 Then
                Dim oBase As New Geral.Base
                myPassword = oBase.Desencripta(PsEncripta)
                oBase = Nothing
            Else
                myPassword = ""
            End If
        End With
        Return True
    End Function

    Public Function Escrever() As Boolean
        Dim MyIni As New ini
        Dim PsEncripta As String = String.Empty
        With MyIni
            .FicheiroIni = myFicheiroIni
            .Escrever(Grupo, ChavePercWindows, myPercursoSage)
            .Escrever(Grupo, ChavePercLog, myPercursoLog)
            .Escrever(Grupo, ChaveEmpresa, myEmpresa)
            .Escrever(Grupo, ChaveLogin, myUser)
            ' An empty password is written without Encripta, which matches the Length check in
            ' Ler. That way an empty password round-trips as empty.
            If myPassword.Length > 0 Then
                Dim oBase As New Geral.Base
                PsEncripta = oBase.Encripta(myPassword)
                .Escrever(Grupo, ChavePassword, PsEncripta)
            Else
                .Escrever(Grupo, ChavePassword, myPassword)
            End If
        End With
        Return True
    End Function

End Class
