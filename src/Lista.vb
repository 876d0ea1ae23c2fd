' Wraps a modal FrmLista grid for picking one row from a DataTable. Set Titulo and
' LarguraDaJanela, then call Lista_Prepara, which creates the form and binds the table, and then
' Lista_Mostra, which shows the form and returns the grid's current record. The form exists only
' between these two calls, so Grelha works only in that window.
Imports Syncfusion.Grouping.Base
Imports System.IO.IsolatedStorage
Imports Syncfusion.Grid.Windows
Imports Syncfusion.GridHelperClasses.Windows


Public Class Lista
    Private myLarguraDaJanela As Integer
    Private myRecord As Syncfusion.Grouping.Record
    Private myTitulo As String
    Private oFrm As FrmLista

    Public Property Grelha() As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
        Get
            Return oFrm.ListaGrid
        End Get
        Set(ByVal value As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)
            oFrm.ListaGrid = value
        End Set
    End Property

    Public WriteOnly Property LarguraDaJanela() As Integer
        Set(ByVal value As Integer)
            myLarguraDaJanela = value
        End Set
    End Property

    Public ReadOnly Property Retorno() As Syncfusion.Grouping.Record
        Get
            Return myRecord
        End Get
    End Property


    Public WriteOnly Property Titulo() As String
        Set(ByVal value As String)
            myTitulo = value
        End Set
    End Property


    ''' <summary>
    ''' Returns whichever record is current when the dialog closes, however it was closed. The form
    ''' reference is then dropped, so Lista_Prepara must run again before the next showing.
    ''' </summary>
    Public Function Lista_Mostra() As Syncfusion.Grouping.Record
        oFrm.ShowDialog()
        myRecord = oFrm.ListaGrid.Table.CurrentRecord
        oFrm = Nothing
        Return myRecord
    End Function

    Public Function Lista_Prepara(ByVal oDataTable As DataTable) As Boolean
        oFrm = New FrmLista
        oFrm.Text = myTitulo
        ' A width of zero or less keeps the form's own width.
        If myLarguraDaJanela > 0 Then
            oFrm.Width = myLarguraDaJanela
        End If
        oFrm.ListaGrid.DataSource = oDataTable
        oFrm.Lista_Act()
        Return True
    End Function

    Sub New()
    End Sub

End Class
