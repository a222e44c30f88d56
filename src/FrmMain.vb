''' <summary>
''' Main window of the patrol program. On load it opens the database through connMyDb; a failure
''' only shows an error box and the window stays open. Its menu items open the device management
''' form and the report forms. Before opening a report form, the report items store that report's
''' SQL in myReportStr1 or myReportStr2.
''' </summary>
Public Class FrmMain

    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If connMyDb() = False Then
            MessageBox.Show("数据库连接失败！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub mnuDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDevice.Click
        FrmDeviceGL.Show()
    End Sub

    ''' <summary>
    ''' Both joins are LEFT JOINs, so a reading whose DeviceNum matches no MachineNumber still gets
    ''' a row, with an empty device name and route.
    ''' </summary>
    Private Sub mnuReport1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReport1.Click
        ' Each reading record with its device's name and route.
        myReportStr1 = "SELECT route.routename, m.MachineName, r.DeviceNum, r.CardNum, r.ReadTime, r.id" _
            & " FROM (ReadRecord AS r LEFT JOIN MachineInfo AS m ON r.DeviceNum = m.MachineNumber)" _
            & " LEFT JOIN route ON m.grid = route.routeid ORDER BY r.ReadTime"
        FrmReport1.Show()
    End Sub

    ''' <summary>
    ''' The LEFT JOIN keeps a device whose grid matches no routeid, with an empty route name.
    ''' </summary>
    Private Sub mnuReport2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReport2.Click
        ' Each device with its route.
        myReportStr2 = "SELECT m.id, m.MachineName, m.MachineNumber, route.routename" _
            & " FROM MachineInfo AS m LEFT JOIN route ON m.grid = route.routeid ORDER BY m.id"
        FrmReport2.Show()
    End Sub

    Private Sub mnuReportV1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReportV1.Click
        FrmReportV1.Show()
    End Sub
End Class
