Imports CrystalDecisions.CrystalReports.Engine
''' <summary>
''' The patrol record report: Section2 holds the captions that FrmReport1 fills when the report
''' initialises.
''' </summary>
Public Class CrystalReport1
    Inherits ReportClass

    Public ReadOnly Section2 As Section

    Public Sub New()
        Section2 = New Section(Me, "text9", "text1", "text2", "text3", "text4", "text5", "text6", "text8", "text7", "text11")
    End Sub
End Class
