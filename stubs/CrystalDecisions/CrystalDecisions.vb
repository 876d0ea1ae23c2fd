' Stand-in for the commercial report engine (namespaces CrystalDecisions.*), which can't be had
' here. It reads a report definition in its own plain-text format and renders the report as plain
' text: its title, each data source connection's settings and each parameter's current values.
' Only the members that Geral uses. The format, one "Key=value" line each ('#' starts a comment):
'   Titulo=<report title>
'   Ligacao=<server name>                   a data source connection (of the report, or of the
'                                           subreport above it)
'   Subrelatorio=<name>                     a subreport
'   Parametro=<name>|<prompt>|<Number, Date, String, ...>|<Discrete or Range>|<Single or Multiple>|<default>;<default>...
Imports System.IO
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Public ReadOnly Property ParameterFields As New ParameterFields
        Public ReadOnly Property DataSourceConnections As New List(Of IConnectionInfo)
        Public ReadOnly Property Subreports As New List(Of ReportDocument)
        Public ReadOnly Property SummaryInfo As New SummaryInfo
        Private myNome As String

        ''' <summary>Reads the definition; a missing or unreadable file throws.</summary>
        Public Sub Load(ByVal filename As String)
            Close()
            Dim relatorio As ReportDocument = Me
            ' Reads a plain-text definition line by line, unlike Crystal Reports, which loads a
            ' binary .rpt file; any line whose key is not one of the four known ones throws
            ' FormatException.
            For Each linha As String In File.ReadAllLines(filename)
                If linha.Trim = "" OrElse linha.StartsWith("#") Then Continue For
                Dim i As Integer = linha.IndexOf("="c)
                If i < 0 Then Throw New FormatException("Linha inválida no mapa: " & linha)
                Dim valor As String = linha.Substring(i + 1).Trim
                Select Case linha.Substring(0, i).Trim
                    Case "Titulo"
                        SummaryInfo.ReportTitle = valor
                    Case "Ligacao"
                        relatorio.DataSourceConnections.Add(New ConnectionInfo With {.ServerName = valor})
                    Case "Subrelatorio"
                        relatorio = New ReportDocument With {.myNome = valor}
                        Subreports.Add(relatorio)
                    Case "Parametro"
                        ParameterFields.Add(New ParameterField(valor.Split("|"c)))
                    Case Else
                        Throw New FormatException("Linha inválida no mapa: " & linha)
                End Select
            Next
        End Sub

        ''' <summary>Unloads the report.</summary>
        Public Sub Close()
            ParameterFields.Clear()
            DataSourceConnections.Clear()
            Subreports.Clear()
            SummaryInfo.ReportTitle = Nothing
        End Sub

        Friend Function Texto() As String
            Dim s As New System.Text.StringBuilder
            If myNome Is Nothing Then s.AppendLine(SummaryInfo.ReportTitle) Else s.AppendLine("Subrelatorio " & myNome)
            For Each c As ConnectionInfo In DataSourceConnections
                s.AppendLine(c.ToString)
            Next
            For Each p As ParameterField In ParameterFields
                s.AppendLine(p.Name & ": " & String.Join("; ", p.CurrentValues))
            Next
            For Each r As ReportDocument In Subreports
                s.Append(r.Texto())
            Next
            Return s.ToString
        End Function

        Public Sub Export(ByVal options As ExportOptions)
            ' Writes the plain-text rendering whatever format the options name, where Crystal
            ' Reports would write PDF, Excel or Word.
            File.WriteAllText(CType(options.DestinationOptions, DiskFileDestinationOptions).DiskFileName, Texto())
        End Sub

        Public Sub ExportToDisk(ByVal formatType As ExportFormatType, ByVal fileName As String)
            ' formatType is ignored here too; the file always holds text.
            File.WriteAllText(fileName, Texto())
        End Sub

        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            ' Copies, collation and page range are ignored; Crystal Reports prints to a real
            ' printer, while this appends text to a file.
            Imprimir("")
        End Sub

        Public Sub PrintToPrinter(ByVal printerSettings As System.Drawing.Printing.PrinterSettings, ByVal pageSettings As System.Drawing.Printing.PageSettings, ByVal reformatReportPageSettings As Boolean)
            Imprimir(printerSettings.PrinterName)
        End Sub

        ''' <summary>
        ''' A printer is a device: each printer is a file in the folder "impressora" of the temporary
        ''' folder, "predefinida.txt" for the default printer, and each print is appended to it.
        ''' </summary>
        Private Sub Imprimir(ByVal impressora As String)
            Dim pasta As String = Path.Combine(Path.GetTempPath(), "impressora")
            Directory.CreateDirectory(pasta)
            File.AppendAllText(Path.Combine(pasta, If(String.IsNullOrEmpty(impressora), "predefinida", impressora) & ".txt"), Texto())
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Shared

    Public Interface IConnectionInfo
        ReadOnly Property ServerName As String
        Sub SetLogon(ByVal user As String, ByVal password As String)
        Sub SetConnection(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String)
    End Interface

    Public Class ConnectionInfo
        Implements IConnectionInfo
        Public Property ServerName As String Implements IConnectionInfo.ServerName
        Public Property DatabaseName As String
        Public Property UserID As String
        Public Property Password As String

        Public Sub SetLogon(ByVal user As String, ByVal password As String) Implements IConnectionInfo.SetLogon
            UserID = user
            Me.Password = password
        End Sub

        Public Sub SetConnection(ByVal server As String, ByVal database As String, ByVal user As String, ByVal password As String) Implements IConnectionInfo.SetConnection
            ServerName = server
            DatabaseName = database
            SetLogon(user, password)
        End Sub

        Public Overrides Function ToString() As String
            Return "Ligacao " & ServerName & ": BaseDados=" & DatabaseName & "; Utilizador=" & UserID & "; Password=" & Password
        End Function
    End Class

    Public Class SummaryInfo
        Public Property ReportTitle As String
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)

        Public Function Find(ByVal parameterName As String, ByVal reportName As String) As ParameterField
            ' reportName is ignored and the first parameter with that name is returned, whereas
            ' Crystal Reports matches it within the named subreport.
            Return Me.FirstOrDefault(Function(p) p.Name = parameterName)
        End Function
    End Class

    Public Class ParameterField
        Public ReadOnly Property Name As String
        Public ReadOnly Property PromptText As String
        Public ReadOnly Property ParameterValueType As ParameterValueKind
        Public ReadOnly Property PromptingType As DiscreteOrRangeKind
        Public ReadOnly Property EnableAllowMultipleValue As Boolean
        Public ReadOnly Property DefaultValues As New ParameterValues
        Public ReadOnly Property CurrentValues As New ParameterValues

        ''' <summary>From a definition's fields: name, prompt, kind, Discrete or Range, Single or Multiple, defaults.</summary>
        Friend Sub New(ByVal campos() As String)
            Name = campos(0)
            PromptText = campos(1)
            ParameterValueType = [Enum].Parse(GetType(ParameterValueKind), campos(2) & "Parameter")
            PromptingType = [Enum].Parse(GetType(DiscreteOrRangeKind), campos(3) & "Value")
            EnableAllowMultipleValue = (campos(4) = "Multiple")
            If campos.Length > 5 AndAlso campos(5) <> "" Then
                For Each v As String In campos(5).Split(";"c)
                    DefaultValues.AddValue(v)
                Next
            End If
        End Sub
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterValue)

        Public Sub AddValue(ByVal value As Object)
            Add(New ParameterDiscreteValue With {.Value = value})
        End Sub

        Public Sub AddRange(ByVal startValue As Object, ByVal endValue As Object, ByVal lowerBoundType As RangeBoundType, ByVal upperBoundType As RangeBoundType)
            ' The bound types are dropped, so every range prints as start .. end; Crystal Reports
            ' keeps inclusive or exclusive bounds.
            Add(New ParameterRangeValue With {.StartValue = startValue, .EndValue = endValue})
        End Sub
    End Class

    Public MustInherit Class ParameterValue
    End Class

    Public Class ParameterDiscreteValue
        Inherits ParameterValue
        Public Property Value As Object

        Public Overrides Function ToString() As String
            Return CStr(Value)
        End Function
    End Class

    Public Class ParameterRangeValue
        Inherits ParameterValue
        Public Property StartValue As Object
        Public Property EndValue As Object

        Public Overrides Function ToString() As String
            Return CStr(StartValue) & " .. " & CStr(EndValue)
        End Function
    End Class

    Public Enum ParameterValueKind
        NumberParameter
        CurrencyParameter
        BooleanParameter
        DateParameter
        StringParameter
        DateTimeParameter
        TimeParameter
    End Enum

    Public Enum DiscreteOrRangeKind
        DiscreteValue
        RangeValue
    End Enum

    Public Enum RangeBoundType
        BoundInclusive
    End Enum

    Public Enum ExportFormatType
        Excel
        PortableDocFormat
        ExcelWorkbook
        WordForWindows
    End Enum

    Public Enum ExportDestinationType
        DiskFile
    End Enum

    Public Class ExportOptions
        Public Property ExportFormatType As ExportFormatType
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatOptions As Object
        Public Property DestinationOptions As Object
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String
    End Class

    Public Class ExcelFormatOptions
    End Class

    Public Class PdfRtfWordFormatOptions
        Public Property FirstPageNumber As Integer
        Public Property LastPageNumber As Integer
        Public Property UsePageRange As Boolean
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    ''' <summary>Shows the rendering of its ReportSource.</summary>
    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.TextBox
        Private myFonte As Object

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = System.Windows.Forms.ScrollBars.Both
        End Sub

        Public Property ReportSource As Object
            Get
                Return myFonte
            End Get
            Set(ByVal value As Object)
                myFonte = value
                ' Anything but a ReportDocument, such as a report file path, throws here; the
                ' Crystal Reports viewer accepts a path as well.
                Text = CType(value, CrystalReports.Engine.ReportDocument).Texto()
            End Set
        End Property
    End Class

End Namespace
