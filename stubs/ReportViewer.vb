' Stand-in for Microsoft.Reporting.WinForms.ReportViewer, a report renderer that is not served here:
' a plain control that takes RefreshReport.
Namespace Global.Microsoft.Reporting.WinForms

    Public Class ReportViewer
        Inherits System.Windows.Forms.Control

        Public Sub RefreshReport()
            Invalidate()
        End Sub
    End Class
End Namespace
