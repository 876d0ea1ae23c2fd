''' <summary>
''' Holds values for a session as ten read/write properties over private fields. These are the
''' connection string, server and database name, SQL login, the user's id, name and level, and the
''' licence and demo flags. No property validates, derives or links its value to another. Callers
''' set and read them directly, and nothing here opens a connection or checks a licence.
''' </summary>
Public Class sessao
    Private myConnectionString As String = String.Empty
    Public Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
        Set(value As String)
            myConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' A new instance starts unlicensed and stays False until a caller sets it.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Public Property Licenciado() As Boolean
        Get
            Return myLicenciado
        End Get
        Set(value As Boolean)
            myLicenciado = value
        End Set
    End Property

    Private myNomeBaseDados As String = String.Empty
    Public Property NomeBaseDados() As String
        Get
            Return myNomeBaseDados
        End Get
        Set(value As String)
            myNomeBaseDados = value
        End Set
    End Property

    Private myServidor As String = String.Empty
    Public Property Servidor() As String
        Get
            Return myServidor
        End Get
        Set(value As String)
            myServidor = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from ConnectionString; setting it does not change ConnectionString.
    ''' </summary>
    Private mySqlPassword As String = String.Empty
    Public Property SqlPassword() As String
        Get
            Return mySqlPassword
        End Get
        Set(value As String)
            mySqlPassword = value
        End Set
    End Property

    Private mySqlUser As String = String.Empty
    Public Property SqlUser() As String
        Get
            Return mySqlUser
        End Get
        Set(value As String)
            mySqlUser = value
        End Set
    End Property

    Private myUserId As String = String.Empty
    Public Property User_Id() As String
        Get
            Return myUserId
        End Get
        Set(value As String)
            myUserId = value
        End Set
    End Property

    Private myUserName As String = String.Empty
    Public Property User_Name() As String
        Get
            Return myUserName
        End Get
        Set(value As String)
            myUserName = value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until a caller assigns a level.
    ''' </summary>
    Private myUserNivel As Integer = 0
    Public Property User_Nivel() As Integer
        Get
            Return myUserNivel
        End Get
        Set(value As Integer)
            myUserNivel = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Licenciado, this defaults to True. A new instance therefore reports demo mode until a
    ''' caller sets it to False.
    ''' </summary>
    Private myVersaoDemo As Boolean = True
    Public Property VersaoDemo() As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(value As Boolean)
            myVersaoDemo = value
        End Set
    End Property

End Class
