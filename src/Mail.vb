' Sends e-mail through SmtpClient using settings from the eMail section of an ini file, whose path
' the caller sets in PercursoFicheiroConfiguracao. Enviar first reads the server, port, SSL flag,
' authentication, sender and a fixed Bcc, decrypting the stored password through Base. It then
' builds and sends the message, raising Progresso before each stage. A failure in either stage
' raises Erro with the error number and message, shows a message box and returns False. Configurar
' opens the settings form on the same ini path.
Imports System.Net.Mail
Imports System.Net

Public Class Mail
    Public Event Erro(ByVal nNumero As Long, ByVal sMensagem As String)
    Public Event Progresso(ByVal sMensagem As String)

    Private myFicheiroIni As String

    Public Property PercursoFicheiroConfiguracao() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    ''' <summary>
    ''' The two Try blocks keep configuration errors apart from sending errors: if reading the
    ''' settings fails, no connection is attempted and the function returns False at once.
    ''' </summary>
    Public Function Enviar(ByVal sPara As String, ByVal sCC As String, ByVal sBcc As String, ByVal sAssunto As String, ByVal sMensagem As String, ByVal bHtml As Boolean) As Boolean
        Dim Pass As String = String.Empty
        Dim myErro As String = String.Empty
        Dim myNumeroErro As Long = 0
        Dim myServidor As String = String.Empty
        Dim myRequerSSL As Boolean
        Dim myPorta As Integer
        Dim myAuth As Boolean
        Dim myUtilizador As String = String.Empty
        Dim myPassWord As String = String.Empty
        Dim myDe As String = String.Empty
        Dim myBcc As String = String.Empty

        Try
            Dim myini As ini
            Dim oBase As Base

            RaiseEvent Progresso("Ler configurações")

            myini = New ini
            myini.FicheiroIni = myFicheiroIni
            oBase = New Base
            myServidor = myini.Ler("eMail", "Servidor")
            ' Only the exact value 1 turns SSL on; anything else, including an empty entry, leaves
            ' it off.
            If myini.Ler("eMail", "ssl") = "1" Then
                myRequerSSL = True
            Else
                myRequerSSL = False
            End If
            ' The port text is converted implicitly, so a missing or non-numeric entry throws and
            ' is reported as a configuration error.
            myPorta = myini.Ler("eMail", "Porta")
            If myini.Ler("eMail", "Autenticacao") = "1" Then
                myAuth = True
                myUtilizador = myini.Ler("eMail", "Utilizador")
                Pass = myini.Ler("eMail", "Password")

                ' A blank stored password is not decrypted, and the credential then uses an empty
                ' password.
                If Pass.Trim > "" Then
                    myPassWord = oBase.Desencripta(Pass)
                End If

            Else
                myAuth = False
                myUtilizador = ""
                myPassWord = ""
            End If
            myDe = myini.Ler("eMail", "De")

            myBcc = myini.Ler("eMail", "Bcc")

            myini = Nothing
        Catch ex As Exception
            myNumeroErro = Err.Number
            myErro = ex.Message
            RaiseEvent Erro(myNumeroErro, myErro)
            MsgBox(ex.Message)
            Enviar = False
            Exit Function
        End Try

        Try
            Dim oMailClient As New SmtpClient
            Dim mymsg As MailMessage

            RaiseEvent Progresso("Ligar ao servidor")


            oMailClient.Host = myServidor

            ' Without authentication, the current Windows user's credentials are sent (set as
            ' Credentials: Mono's SmtpClient refuses UseDefaultCredentials = True).
            If myAuth = False Then
                oMailClient.Credentials = CredentialCache.DefaultNetworkCredentials
            Else
                oMailClient.UseDefaultCredentials = False
                oMailClient.Credentials = New NetworkCredential(myUtilizador, myPassWord)
            End If

            oMailClient.Port = myPorta

            oMailClient.EnableSsl = myRequerSSL


            RaiseEvent Progresso("Compor Mensagem")

            mymsg = New MailMessage

            mymsg.From = New MailAddress(myDe)
            'Inicio Destino
            If sPara.Trim > "" Then
                mymsg.To.Add(sPara)
            End If
            If sCC.Trim > "" Then
                mymsg.CC.Add(sCC)
            End If
            If sBcc.Trim > "" Then
                mymsg.Bcc.Add(sBcc)
            End If
            ' The configured Bcc is added on top of the caller's, so when it is set every message
            ' also goes to it.
            If myBcc.Trim > "" Then
                mymsg.Bcc.Add(myBcc)
            End If

            mymsg.Subject = sAssunto.ToString
            mymsg.IsBodyHtml = bHtml
            mymsg.Body = sMensagem.ToString

            RaiseEvent Progresso("Enviar mensagem")
            oMailClient.Send(mymsg)
            Enviar = True
        Catch ex As Exception
            myNumeroErro = Err.Number
            myErro = ex.Message
            RaiseEvent Erro(myNumeroErro, myErro)
            MsgBox(ex.ToString)
            Enviar = False
        End Try

    End Function
    ''' <summary>
    ''' Set PercursoFicheiroConfiguracao first; the form receives that path and is shown modally.
    ''' </summary>
    Public Sub Configurar()
        Dim myFrm As New frmMailConfig

        myFrm.Percurso = myFicheiroIni
        myFrm.ShowDialog()
    End Sub
End Class
