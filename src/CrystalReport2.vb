''' <summary>
''' The device report that FrmReport2 shows.
''' </summary>
Public Class CrystalReport2
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass
End Class
