' Stand-in for Microsoft.Reporting.WinForms.ReportViewer, a report renderer that is not served here:
' RefreshReport shows a copy of the rows of its local report's first data source, a DataTable, in a
' grid. There is no report definition.
Namespace Global.Microsoft.Reporting.WinForms

    Public Class ReportDataSource
        Public Name As String
        Public Value As Object

        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    Public Class LocalReport
        Public ReadOnly DataSources As New List(Of ReportDataSource)
    End Class

    Public Class ReportViewer
        Inherits System.Windows.Forms.Control

        Public ReadOnly LocalReport As New LocalReport
        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Public Sub RefreshReport()
            If LocalReport.DataSources.Count > 0 Then Grid.DataSource = DirectCast(LocalReport.DataSources(0).Value, DataTable).Copy()
        End Sub
    End Class
End Namespace
