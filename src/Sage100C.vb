''' <summary>
''' Form for viewing and editing the stored connection settings. On load it reads them through a
''' cl_Sage100c instance into the text boxes. Confirmar writes the boxes back through a new instance
''' and then closes the form. FicheiroIni must be set before the form loads, because PreparaEcran
''' reads it at that point.
''' </summary>
Public Class Sage100C

    Private myFicheiroIni As String = String.Empty
    Public WriteOnly Property FicheiroIni() As String
        Set(value As String)
            myFicheiroIni = value
        End Set
    End Property

    Private Sub Sage100C_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PreparaEcran()
    End Sub

    Private Sub PreparaEcran()
        Dim MyPercursos As New cl_Sage100c
        With MyPercursos
            .FicheiroIni = myFicheiroIni
            .Ler()
            tb_Percurso.Text = .PercursoSage
            tb_Log.Text = .PercursoLog
            tb_Empresa.Text = .Empresa
            tb_Utilizador.Text = .User
            tb_Password.Text = .Password
        End With
        MyPercursos = Nothing
    End Sub

    Private Sub Gravar()
        Dim MyPercursos As New cl_Sage100c
        With MyPercursos
            .FicheiroIni = myFicheiroIni
            .PercursoSage = tb_Percurso.Text
            .PercursoLog = tb_Log.Text
            .Empresa = tb_Empresa.Text
            .User = tb_Utilizador.Text
            .Password = tb_Password.Text
            .Escrever()
        End With
    End Sub

    Private Sub bt_Sage_Click(sender As Object, e As EventArgs) Handles bt_Sage.Click
        ' Both folder buttons share one dialog, so this option is set again on each click. A
        ' cancelled dialog leaves the text box unchanged.
        EscolheDirectoria.ShowNewFolderButton = False
        If EscolheDirectoria.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tb_Percurso.Text = EscolheDirectoria.SelectedPath
        End If
    End Sub

    Private Sub bt_Log_Click(sender As Object, e As EventArgs) Handles bt_Log.Click
        EscolheDirectoria.ShowNewFolderButton = False
        If EscolheDirectoria.ShowDialog() = Windows.Forms.DialogResult.OK Then
            tb_Log.Text = EscolheDirectoria.SelectedPath
        End If
    End Sub

    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        Me.Close()
    End Sub

    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        ' Only this path saves. Sair, or closing the window any other way, discards any edits.
        Gravar()
        Me.Close()
    End Sub
End Class
