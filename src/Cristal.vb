Imports CrystalDecisions.CrystalReports.engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms

''' <summary>
''' Loads a Crystal Reports file, logs its SQL connections on, fills its parameters and prints it;
''' the report path and logon values come from the write-only properties, which must be set before
''' ExtraiMapa. One ReportDocument is shared by all steps, and Imprimir, PDF and Excell each close
''' it, so it must be loaded again before another use.
''' </summary>
Public Class Cristal
    'Campos necessários para o mapa
    Private myMapa As New ReportDocument

    Private myNomeMapa As String
    Private mySqlServidor As String
    Private mySqlUser As String
    Private mySqlPassword As String
    Private ReadOnly mySqlNomeBaseDados As String
    Private ReadOnly myNomePdf As String
    Private ReadOnly myNomeExcel As String

    ''' <summary>
    ''' Runs the steps in a fixed order, load, logon, parameters, print, and returns False as soon
    ''' as one fails, skipping the rest.
    ''' </summary>
    Public Function ExtraiMapa() As Boolean

        If ExisteMapa() Then
            If LigarMapa() Then
                If AtribuirParametros() Then
                    If Imprimir() Then
                        Return True

                    Else
                        Return False


                    End If
                Else
                    Return False

                End If

            Else
                Return False

            End If
        Else
            Return False

        End If

    End Function
    Private Function AtribuirParametros() As Boolean


        Dim lParametro As ParameterField

        ' Every parameter of the main report gets the same fixed value after its name and prompt
        ' are shown in a message box, and the method returns True regardless.
        For Each lParametro In myMapa.ParameterFields
            MsgBox("Nome =" & lParametro.Name & vbCrLf & "PromptText=" & lParametro.PromptText)
            lParametro.CurrentValues.AddValue("123456789")

        Next lParametro

        Return True

    End Function
    ''' <summary>
    ''' Exports to Excel at myNomeExcel and closes the report; with no Try here, an export error
    ''' reaches the caller.
    ''' </summary>
    Private Function Excell() As Boolean
        Dim lExcell As New ExportOptions

        Dim lDiskOptions As New DiskFileDestinationOptions

        lExcell.ExportFormatType = ExportFormatType.Excel
        lExcell.ExportDestinationType = ExportDestinationType.DiskFile

        lDiskOptions.DiskFileName = myNomeExcel
        lExcell.DestinationOptions = lDiskOptions

        myMapa.Export(lExcell)
        myMapa.Close()


        Return True
    End Function
    Private Function ExisteMapa() As Boolean


        Try

            ' A failed Load, such as a bad path in NomeDoMapa, becomes False so ExtraiMapa stops
            ' early.
            myMapa.Load(myNomeMapa)

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function Imprimir() As Boolean

        Try
            ' One collated copy; start and end page 0 print every page.
            myMapa.PrintToPrinter(1, True, 0, 0)
            myMapa.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function LigarMapa() As Boolean

        Dim lConnection As CrystalDecisions.Shared.IConnectionInfo
        Dim lSubReport As ReportDocument

        Try

            ' Only connections whose ServerName equals SqlServidor receive the stored user and
            ' password; connections to other servers keep their saved logon.
            For Each lConnection In myMapa.DataSourceConnections

                If lConnection.ServerName = mySqlServidor Then

                    lConnection.SetLogon(mySqlUser, mySqlPassword)

                End If

            Next lConnection

            ' Subreports have their own connection lists, so each is matched the same way or its
            ' data would not log on.
            For Each lSubReport In myMapa.Subreports


                For Each lConnection In lSubReport.DataSourceConnections
                    If lConnection.ServerName = mySqlServidor Then

                        lConnection.SetLogon(mySqlUser, mySqlPassword)

                    End If

                Next lConnection
            Next lSubReport

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Private Function PDF() As Boolean

        Dim lPDFOptions As New ExportOptions

        Dim lPDFFormatOptions As New PdfRtfWordFormatOptions

        Dim lDiskOptions As New DiskFileDestinationOptions

        Try
            lPDFOptions.ExportFormatType = ExportFormatType.PortableDocFormat

            lPDFFormatOptions.FirstPageNumber = 1
            ' The page range 1 to 5 limits the PDF to the first five pages.
            lPDFFormatOptions.LastPageNumber = 5
            lPDFFormatOptions.UsePageRange = True

            lPDFOptions.ExportFormatOptions = lPDFFormatOptions

            lPDFOptions.ExportDestinationType = ExportDestinationType.DiskFile

            lDiskOptions.DiskFileName = myNomePdf
            lPDFOptions.DestinationOptions = lDiskOptions

            myMapa.Export(lPDFOptions)

            myMapa.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Path passed to ReportDocument.Load in ExisteMapa.
    ''' </summary>
    Public WriteOnly Property NomeDoMapa() As String
        Set(ByVal value As String)
            myNomeMapa = value
        End Set
    End Property
    Public WriteOnly Property SqlNomeBaseDados() As String
        Set(ByVal value As String)

        End Set
    End Property
    Public WriteOnly Property SqlPassword() As String
        Set(ByVal value As String)
            mySqlPassword = value
        End Set
    End Property
    Public WriteOnly Property SqlServidor() As String
        Set(ByVal value As String)
            mySqlServidor = value
        End Set
    End Property
    Public WriteOnly Property SqlUser() As String
        Set(ByVal value As String)
            mySqlUser = value
        End Set
    End Property

End Class
