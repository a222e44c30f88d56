''' <summary>
''' Shows the dataset's PatrolTime table in a local ReportViewer under the data source name
''' "MydataDataSet_PatrolTime". A toolbar button refills that table through the table adapter's
''' FillBy query and redraws the report, showing any exception message.
''' </summary>
Public Class FrmReportV1


    Private Sub FrmReportV1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ReportViewer1.LocalReport.DataSources.Add(New Microsoft.Reporting.WinForms.ReportDataSource("MydataDataSet_PatrolTime", Me.MydataDataSet1.PatrolTime))
        Me.ReportViewer1.RefreshReport()
    End Sub
    Private Sub FillByToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FillByToolStripButton.Click
        Try
            Me.PatrolTimeTableAdapter1.FillBy(Me.MydataDataSet1.PatrolTime)
            Me.ReportViewer1.RefreshReport()
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
