''' <summary>
''' Shows the SQL settings stored in the given ini file for editing: the four SQL keys are read, the
''' password decrypted with Base.Desencripta, and frmSql is opened modally with them. Unless the
''' dialog reports Saida -1, the edited values are written back with the password shifted again by
''' Base.Encripta. The result is True whether the settings were saved or not.
''' </summary>
Public Class cl_SqlConnection

    Public Function Connection_Show(ByVal sFicheiroIni As String) As Boolean

        Dim sServidor As String = String.Empty
        Dim sEmpresa As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPassword As String = String.Empty

        Dim ini As New ini
        Dim Base As New Base

        ini.FicheiroIni = sFicheiroIni
        sServidor = ini.Ler("SQL", "Servidor")
        sEmpresa = ini.Ler("SQL", "Empresa")
        sUser = ini.Ler("SQL", "Username")
        sPassword = ini.Ler("SQL", "Password")
        sPassword = Base.Desencripta(sPassword)

        Dim frm As New frmSql
        frm.sServidor = sServidor
        frm.sUser = sUser
        frm.sPassword = sPassword
        frm.sBaseDados = sEmpresa
        frm.ShowDialog()

        If frm.Saida = -1 Then
        Else
            ini.Escrever("SQL", "Servidor", frm.cb_Servidor.Text)
            ini.Escrever("SQL", "Empresa", frm.cb_BaseDeDados.Text)
            ini.Escrever("SQL", "Username", frm.campo_username.Text)
            ini.Escrever("SQL", "Password", Base.Encripta(frm.campo_password.Text))

        End If


        ini = Nothing
        frm = Nothing
        Base = Nothing
        Return True


    End Function


End Class
