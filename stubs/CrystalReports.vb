' Stand-in for Crystal Reports (CrystalDecisions.CrystalReports.Engine and
' CrystalDecisions.Windows.Forms), a report renderer that is not served here. Only what the program
' calls: a report holds text objects and a data source, and the viewer shows the text objects as a
' header line and the rows in a grid.
Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class TextObject
        Public Text As String = ""
    End Class

    Public Class Section
        Public ReadOnly ReportObjects As New Dictionary(Of String, TextObject)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal report As ReportClass, ByVal ParamArray names() As String)
            For Each name As String In names
                ReportObjects.Add(name, New TextObject)
            Next
            report.Sections.Add(Me)
        End Sub
    End Class

    Public Class ReportClass
        Inherits ComponentModel.Component

        Public Event InitReport As EventHandler
        Friend ReadOnly Sections As New List(Of Section)
        Friend DataSource As DataTable
        Private Initialized As Boolean

        Public Sub SetDataSource(ByVal dataTable As DataTable)
            DataSource = dataTable
        End Sub

        ''' <summary>Raises InitReport the first time the report is shown.</summary>
        Friend Sub Init()
            If Initialized Then Exit Sub
            Initialized = True
            RaiseEvent InitReport(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace Global.CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Public ActiveViewIndex As Integer
        Public ToolPanelView As ToolPanelViewType
        Public ShowExportButton As Boolean
        Friend ReadOnly Header As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private Source As CrystalReports.Engine.ReportClass

        Public Sub New()
            Controls.Add(Grid)
            Controls.Add(Header)
        End Sub

        Public Property ReportSource() As Object
            Get
                Return Source
            End Get
            Set(ByVal value As Object)
                Source = value
                If IsHandleCreated Then ShowReport()
            End Set
        End Property

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ShowReport()
        End Sub

        Private Sub ShowReport()
            If Source Is Nothing Then Exit Sub
            Source.Init()
            Header.Text = String.Join("  ", From s In Source.Sections From t In s.ReportObjects.Values Select t.Text)
            Grid.DataSource = Source.DataSource
        End Sub
    End Class
End Namespace
