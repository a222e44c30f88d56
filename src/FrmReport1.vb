' Shows a Crystal Reports viewer over the result of a query held in myReportStr1. On load, the
' form runs that query through OLE DB with the connection string constr, fills a DataTable, binds
' it to CrystalReport11 and gives the report to the viewer. When the report initializes, its
' header text objects in Section2 get localized strings from the resource manager rm, plus the
' login user name. The export button is shown or hidden by the shared flag myExportData.
Imports System.Data.OleDb
Public Class FrmReport1
    ''' <summary>
    ''' Declared as Object, so each getstring call on it is resolved late at run time; every caption
    ''' on this form and its report comes from this one resource set.
    ''' </summary>
    Dim rm As Object = New System.Resources.ResourceManager("quadano.FrmXCjgCx", System.Reflection.Assembly.GetExecutingAssembly())
    Private Sub FrmReport1_FormClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        ' Disposing on close frees the report and viewer resources rather than leaving them for
        ' the finalizer.
        Me.Dispose()
    End Sub

    Private Sub FrmReport1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = rm.getstring("str14")
        Me.CrystalReportViewer1.ShowExportButton = myExportData

        ' With no query text there is nothing to report, so the form disposes itself and skips all
        ' database work.
        If (myReportStr1 = "") Then
            Me.Dispose()
            Exit Sub
        End If
        Dim mycmd As OleDbCommand = New OleDbCommand
        Dim da As OleDbDataAdapter
        ' The Using block closes the connection as soon as the data is loaded; the report keeps
        ' working from the in-memory DataTable afterward.
        Using connection As New OleDbConnection(constr)
            connection.Open()
            mycmd.CommandText = myReportStr1
            mycmd.Connection = connection
            da = New OleDbDataAdapter(mycmd)
            Dim dt As New DataTable
            da.Fill(dt)
            ' The data source must be set before the report is assigned to the viewer, so the
            ' viewer renders with rows already bound.
            Me.CrystalReport11.SetDataSource(dt)
            Me.CrystalReportViewer1.ReportSource = Me.CrystalReport11
        End Using


    End Sub
    ''' <summary>
    ''' Runs when the report object initializes and fills the static header labels in Section2 by
    ''' name; DirectCast fails if a named object is not a TextObject.
    ''' </summary>
    Private Sub CrystalReport11_InitReport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrystalReport11.InitReport
        Dim dda As String

        Dim text1 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text1"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text1.Text = rm.getstring("str62")
        Dim text2 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text2"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text2.Text = rm.getstring("str43")
        Dim text3 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text3"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text3.Text = rm.getstring("str44")
        Dim text4 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text4"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text4.Text = rm.getstring("str45")
        Dim text5 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text5"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text5.Text = rm.getstring("str49")
        Dim text6 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text6"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text6.Text = rm.getstring("str48")
        Dim text7 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text7"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text7.Text = rm.getstring("str18")
        Dim text8 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text8"), CrystalDecisions.CrystalReports.Engine.TextObject)
        ' This header gets the literal text "id" instead of a resource string.
        text8.Text = "id"
        Dim text9 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text9"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text9.Text = rm.getstring("str14")
        Dim text11 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text11"), CrystalDecisions.CrystalReports.Engine.TextObject)
        text11.Text = LoginUserName
        ' A non-empty value from the config file is written into a header text object; an empty
        ' result leaves the header as set above.
        dda = GetConfigInfo("system", "GuestLtd", "", "myconfig.xml")
        If dda <> "" Then
            Dim text12 As CrystalDecisions.CrystalReports.Engine.TextObject = DirectCast(Me.CrystalReport11.Section2.ReportObjects("text11"), CrystalDecisions.CrystalReports.Engine.TextObject)
            text12.Text = dda
        End If
    End Sub
End Class
