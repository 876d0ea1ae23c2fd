''' <summary>
''' Shows a report: Cristal2013 sets the viewer's ReportSource.
''' </summary>
Public Class FrmVisu
End Class
