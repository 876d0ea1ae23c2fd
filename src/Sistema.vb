' Records the version of a running executable for each application number in the table
' isi_sistema, creating that table first if the database lacks it. sistema checks the table,
' normalizes the version, and then reads the row for the application number through AcessoDados.
' From there it inserts a new row, raises the stored version, or warns the user that a newer
' version is already recorded. Versions are compared as plain strings after each part is padded to
' a fixed width. A separate helper returns the parent folder of the shared desktop.
Imports System.IO
Imports System.Management
Public Class Sistema

    ''' <summary>
    ''' Creates the table when the count query returns no row or a zero count. Returns True whether
    ''' or not it created anything, and False only after showing an exception's message.
    ''' </summary>
    Private Function bExisteTabela(ByVal sConnection As String) As Boolean

        Dim sql As String = String.Empty
        Dim objSQL As AcessoDados
        Dim dt_Resultado As DataTable
        Dim bCriarTabela As Boolean = False
        Try
            sql = "SELECT COUNT(TABLE_CATALOG) AS Contador "
            sql = sql & " FROM            INFORMATION_SCHEMA.TABLES "
            sql = sql & " WHERE        (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = 'isi_sistema')"
            objSQL = New AcessoDados
            objSQL.ConectionString = sConnection

            dt_Resultado = objSQL.DataTable_Get(sql)

            If dt_Resultado.Rows.Count = 0 Then
                bCriarTabela = True
            ElseIf dt_Resultado.Rows(0).Item("Contador") = 0 Then
                bCriarTabela = True
            End If
            dt_Resultado = Nothing

            If bCriarTabela Then
                sql = " CREATE TABLE [dbo].[isi_sistema]( "
                sql = sql & "[Numero] [smallint] NOT NULL, "
                sql = sql & "[VersaoCatalogo] [int] NULL, "
                sql = sql & "[Logotipo] [image] NULL, "
                sql = sql & "[versaoEXE] [nvarchar](25) NULL, "
                sql = sql & "CONSTRAINT [PK_isi_sistema] PRIMARY KEY CLUSTERED "
                sql = sql & "( "
                sql = sql & "[Numero] ASC "
                sql = sql & ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                sql = sql & " ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] "
                objSQL.ExecutaSql(sql)
            End If

            objSQL = Nothing
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    Public Function sistema(ByVal iNumeroAplicacao As Integer, ByVal sVersao As String, ByVal sLigacaobd As String) As Boolean
        Dim sSQL As String = String.Empty
        Dim objSQL As AcessoDados
        Dim dt_Resultado As DataTable
        Dim itm As DataRow
        ' The result is ignored, so a failed check shows a message and the lookup still runs.
        bExisteTabela(sLigacaobd)
        sVersao = FormataVersao(sVersao)
        ' DataTable_Set reuses this same SELECT to write the row back, so every column assigned
        ' below must be listed here.
        sSQL = "SELECT Numero, VersaoCatalogo, versaoEXE FROM isi_sistema WHERE  (Numero = " & iNumeroAplicacao & ")"

        objSQL = New AcessoDados
        objSQL.ConectionString = sLigacaobd

        dt_Resultado = objSQL.DataTable_Get(sSQL)
        ' With no row for this number, one is inserted with VersaoCatalogo 0.
        If dt_Resultado.Rows.Count = 0 Then
            itm = dt_Resultado.NewRow()
            itm("Numero") = iNumeroAplicacao
            itm("VersaoCatalogo") = 0
            itm("versaoEXE") = sVersao


            dt_Resultado.Rows.Add(itm)
            'Grava
            objSQL.DataTable_Set(dt_Resultado, sSQL)

        Else
            If sVersao > FormataVersao(Rotinas.transformaEmString(dt_Resultado.Rows(0).Item("versaoEXE"))) Then
                dt_Resultado.Rows(0).Item("versaoEXE") = sVersao
                'Grava
                objSQL.DataTable_Set(dt_Resultado, sSQL)
            ElseIf FormataVersao(Rotinas.transformaEmString(dt_Resultado.Rows(0).Item("versaoEXE"))) > sVersao Then
                MsgBox("A sua versão está desactualizada." & vbNewLine & "Deve fazer o upgrade para a versão " & FormataVersao(Rotinas.transformaEmString(dt_Resultado.Rows(0).Item("versaoEXE"))), MsgBoxStyle.Exclamation, "Atenção")
            End If
        End If
        Return True
    End Function

    Private Function FormataVersao(ByVal sVersao As String) As String
        Dim sVersoes() As String

        If Trim(sVersao) = "" Then
            FormataVersao = ""
        Else
            ' Expects at least four dot-separated parts; any further parts are ignored.
            sVersoes = Split(sVersao, ".")
            FormataVersao = Format(Val(sVersoes(0)), "00") & "." & Format(Val(sVersoes(1)), "00") & "." & Format(Val(sVersoes(2)), "000") & "." & Format(Val(sVersoes(3)), "0000")

        End If
    End Function

    Public Function GetPublicFolder() As String
        Dim ipPath As String
        Try
            ' Taking the directory name of the common desktop yields its parent, such as
            ' C:\Users\Public for C:\Users\Public\Desktop.
            ipPath = IO.Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory))

            Return ipPath
        Catch ex As Exception
            ipPath = ""
        End Try
        Return ipPath
    End Function
End Class
