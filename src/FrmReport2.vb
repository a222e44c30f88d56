' Shows a Crystal Reports viewer bound to the rows returned by the query in myReportStr2, loaded
' through OLE DB with the connection string constr. It follows the same load steps as the other
' Crystal report form, but wraps them in error handling and sets no captions.
Imports System.Data.OleDb
Public Class FrmReport2

    Private Sub FrmReport2_FormClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub FrmReport2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure, such as a bad connection string or invalid SQL, is caught and reported in
        ' an error message box, and the form stays open.
        Try


            Me.CrystalReportViewer1.ShowExportButton = myExportData
            If (myReportStr2 = "") Then
                Me.Dispose()
                Exit Sub
            End If
            Dim mycmd As OleDbCommand = New OleDbCommand
            Dim da As OleDbDataAdapter
            Using connection As New OleDbConnection(constr)
                connection.Open()
                mycmd.CommandText = myReportStr2
                mycmd.Connection = connection
                da = New OleDbDataAdapter(mycmd)
                Dim dt As New DataTable
                da.Fill(dt)
                Me.CrystalReport21.SetDataSource(dt)
                Me.CrystalReportViewer1.ReportSource = Me.CrystalReport21
            End Using

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
