Imports CrystalDecisions.Windows.Forms

Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets a fresh copy of the database holding
    ''' one route, two machines, two reads and two patrol times, with the program connected to it.
    ''' </summary>
    Private ReadOnly File As String = UseDatabase( _
        "insert into route values (1, 'East')", _
        "insert into MachineInfo (MachineName, MachineNumber, grid) values ('Gate', '1001', 1), ('Hall', '1002', 1)", _
        "insert into ReadRecord (DeviceNum, CardNum, ReadTime) values ('1001', 'A1', '2026-12-01 10:00:00'), ('1002', 'A2', '2026-12-01 11:00:00')", _
        "insert into PatrolTime (routeid, BeginTime, EndTime) values (1, '2026-12-01 08:00:00', '2026-12-01 09:00:00'), (1, '2026-12-02 08:00:00', '2026-12-02 09:00:00')")

    ''' <summary>
    ''' Runs after each test, putting GuestLtd and both report queries back so the next test starts
    ''' from empty.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        WriteConfigInfo("system", "GuestLtd", "", "myconfig.xml")
        myReportStr1 = "" : myReportStr2 = ""
    End Sub

    <Fact>
    Public Sub MainWindowConnectsAndOpensDeviceManagementAndReports()
        Using main As New FrmMain
            ' Disconnecting first means isConnDb can only turn True through the main window's own
            ' load.
            DisconnMyDB()
            main.Show()
            Assert.True(isConnDb)
            main.mnuDevice.PerformClick()
            Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is FrmDeviceGL)
            main.mnuReport1.PerformClick()
            Dim report1 = Application.OpenForms.OfType(Of FrmReport1).Single()
            ' Report 1 joins each read to its machine and route; only its first four columns,
            ' route, machine name, machine number and card, are compared.
            Assert.Equal({"East Gate 1001 A1", "East Hall 1002 A2"}, From r As DataRow In report1.CrystalReport11.DataSource.Rows Select String.Join(" ", r.ItemArray.Take(4)))
            main.mnuReport2.PerformClick()
            Dim report2 = Application.OpenForms.OfType(Of FrmReport2).Single()
            ' Report 2 lists one row per machine: an id, the name, the number and the route name.
            Assert.Equal({"1 Gate 1001 East", "2 Hall 1002 East"}, From r As DataRow In report2.CrystalReport21.DataSource.Rows Select String.Join(" ", r.ItemArray))
            main.mnuReportV1.PerformClick()
            Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is FrmReportV1)
            ' ToArray copies the list first, since closing a form changes Application.OpenForms
            ' while looping.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If f IsNot main Then f.Close()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Report1ShowsTheRowsAndCaptionsWithGuestLtdForTheUser()
        LoginUserName = "Wang"
        myReportStr1 = "select DeviceNum, CardNum from ReadRecord"
        ' The handle count taken before the form opens is compared after it is disposed, so the
        ' form must release the database file.
        Dim openFiles As Integer = OpenHandles(File)
        For Each guestLtd As String In {"", "Acme Ltd"}
            WriteConfigInfo("system", "GuestLtd", guestLtd, "myconfig.xml")
            Using f As New FrmReport1
                f.Show()
                Dim viewer As CrystalReportViewer = f.CrystalReportViewer1
                Assert.Equal(2, viewer.Grid.Rows.Count)
                Assert.Equal("巡检记录报表", f.Text)
                Assert.StartsWith("巡检记录报表  路线名称  设备名称  设备号  卡号  巡检时间  备注  id  使用单位：  ", viewer.Header.Text)
                ' An empty GuestLtd makes the header end with the login user name; otherwise it
                ' ends with the GuestLtd value.
                Assert.EndsWith(If(guestLtd = "", "Wang", guestLtd), viewer.Header.Text)
            End Using
            Assert.Equal(openFiles, OpenHandles(File))
        Next
    End Sub

    <Fact>
    Public Sub Report2ShowsItsQueryOrClosesWhenEmpty()
        myReportStr2 = "select MachineNumber from MachineInfo"
        Dim openFiles As Integer = OpenHandles(File)
        Using f As New FrmReport2
            f.Show()
            Assert.Equal({"1001", "1002"}, From r As DataGridViewRow In f.CrystalReportViewer1.Grid.Rows Select r.Cells(0).Value)
        End Using
        myReportStr2 = "select MachineNumber from NoSuchTable"
        Using f As New FrmReport2
            ' Set up before Show so the error box raised during load is answered; its text names
            ' the missing table.
            Dim messages As List(Of String) = AnswerMessage()
            f.Show()
            Assert.Contains("NoSuchTable", messages.Single())
        End Using
        Assert.Equal(openFiles, OpenHandles(File))
        myReportStr2 = ""
        Dim empty As New FrmReport2
        ' The form disposes itself in Load, so Show may find it disposed.
        Record.Exception(Sub() empty.Show())
        Assert.True(empty.IsDisposed)
    End Sub

    <Fact>
    Public Sub FillByLoadsPatrolTimeAndReplacesOnTheNextClick()
        Using f As New FrmReportV1
            f.Show()
            f.FillByToolStripButton.PerformClick()
            Assert.Equal(2, f.MydataDataSet1.PatrolTime.Rows.Count)
            Assert.Equal(2, f.ReportViewer1.Grid.Rows.Count)
            ' Deleting id 1 leaves only the second day's row, so the next click must replace the
            ' loaded rows; appending would give three.
            Query(File, "delete from PatrolTime where id = 1")
            f.FillByToolStripButton.PerformClick()
            ' Both the dataset and the viewer grid must hold just that remaining row.
            Assert.Equal(New Date(2026, 12, 2, 8, 0, 0), f.MydataDataSet1.PatrolTime.Rows.Cast(Of DataRow).Single()("BeginTime"))
            Assert.Equal(New Date(2026, 12, 2, 8, 0, 0), f.ReportViewer1.Grid.Rows(0).Cells("BeginTime").Value)
        End Using
    End Sub
End Class
