''' <summary>
''' Tests of the device management form on a database seeded with two routes and three devices. They
''' cover listing all devices or one route's devices, renaming in the grid, adding, changing a route
''' and deleting. They also cover adding devices from reading records and reading a device number
''' over a serial line. xUnit builds a new instance for each test, so each test gets its own shown
''' form. Dispose resets the shared myMachConnect and LoginJiBie for later tests. Each dialog is
''' answered by a handler set up before the click that opens it.
''' </summary>
Public Class DeviceGLTests
    Implements IDisposable

    ''' <summary>
    ''' Route 1 is East and route 2 is West. Gate and Hall are on East and Store is on West; the
    ''' expected rows show them as ids 1, 2 and 3.
    ''' </summary>
    Private ReadOnly File As String = UseDatabase( _
        "insert into route values (1, 'East'), (2, 'West')", _
        "insert into MachineInfo (MachineName, MachineNumber, grid) values ('Gate', '1001', 1), ('Store', '1002', 2), ('Hall', '1003', 1)")
    Private ReadOnly Form As New FrmDeviceGL

    Public Sub New()
        ' ToolbarIsOffWithoutTheMachineCheck shows the toolbar is off when this is False at Show,
        ' so it is set before Form.Show.
        myMachConnect = True
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        myMachConnect = False
        LoginJiBie = ""
        Form.Dispose()
    End Sub

    ''' <summary>The grid's rows as "number name device-number route".</summary>
    Private Function Rows() As String()
        ' Cells 0 to 3 hold the number, name, device number and route, joined with spaces.
        Return (From r As DataGridViewRow In Form.DataGridView1.Rows _
                Select String.Join(" ", Enumerable.Range(0, 4).Select(Function(i) r.Cells(i).Value.ToString()))).ToArray()
    End Function

    Private Sub SelectRoute(ByVal index As Integer)
        ' Nodes(0) is the all-routes root; its children are the routes in routeid order, so index
        ' 0 is East and 1 is West.
        Form.TreeViewRoute.SelectedNode = Form.TreeViewRoute.Nodes(0).Nodes(index)
    End Sub

    ''' <summary>Answers the next FrmMachineAdd: fills it, picks the route, clicks its visible button.</summary>
    Private Sub AnswerMachineAdd(ByVal name As String, ByVal number As String, ByVal route As Integer)
        Answer("FrmMachineAdd", Sub(f As FrmMachineAdd)
                                    f.TxtMachineName.Text = name
                                    f.TxtMachineNumber.Text = number
                                    ' cmbRoute lists routes by routeid, so index 1 picks West,
                                    ' whose routeid is 2.
                                    f.cmbRoute.SelectedIndex = route
                                    ' Clicks whichever button the caller made visible, so one
                                    ' helper serves both adding and changing.
                                    If f.btnAdd.Visible Then f.btnAdd.PerformClick() Else f.cmdSave.PerformClick()
                                End Sub)
    End Sub

    Private Sub Rename(ByVal row As Integer, ByVal name As String)
        Form.DataGridView1.CurrentCell = Form.DataGridView1.Rows(row).Cells(1)
        ' The name is typed into the editing control and committed with EndEdit, as a user edit
        ' would be.
        Form.DataGridView1.BeginEdit(True)
        Form.DataGridView1.EditingControl.Text = name
        Form.DataGridView1.EndEdit()
    End Sub

    <Fact>
    Public Sub ListsEveryDeviceOrOneRoutesDevicesNumberedInTheWholeTable()
        Assert.Equal({"所有路线", "East", "West"}, {Form.TreeViewRoute.Nodes(0).Text, Form.TreeViewRoute.Nodes(0).Nodes(0).Text, Form.TreeViewRoute.Nodes(0).Nodes(1).Text})
        Assert.Equal({"1 Gate 1001 East", "2 Store 1002 West", "3 Hall 1003 East"}, Rows())
        SelectRoute(0)
        Assert.Equal({"1 Gate 1001 East", "3 Hall 1003 East"}, Rows())
        SelectRoute(1)
        Assert.Equal({"2 Store 1002 West"}, Rows())
    End Sub

    <Fact>
    Public Sub RenamesInTheGridExceptForLevelC()
        Rename(1, "Storehouse")
        ' Query's result values come back joined with commas.
        Assert.Equal("Gate,Storehouse,Hall", Query(File, "select MachineName from MachineInfo order by id"))
        ' At level C the rename is expected to be refused, so the stored names stay as they were.
        LoginJiBie = "C"
        Rename(0, "Door")
        Assert.Equal("Gate,Storehouse,Hall", Query(File, "select MachineName from MachineInfo order by id"))
    End Sub

    <Fact>
    Public Sub AddsADeviceUnderTheChosenRoute()
        ' Route index 1 is West, routeid 2, so the new row's grid is expected to be 2 and its id
        ' 4.
        AnswerMachineAdd("Yard", "1004", 1)
        Form.tsbtnAddDevice.PerformClick()
        Assert.Equal("Yard 1004 2", Query(File, "select MachineName || ' ' || MachineNumber || ' ' || grid from MachineInfo where id = 4"))
        SelectRoute(1)
        Assert.Equal({"2 Store 1002 West", "4 Yard 1004 West"}, Rows())
    End Sub

    <Fact>
    Public Sub ChangesADevicesRoute()
        ' The current row selects Gate; the answer keeps its name and number and moves it to West.
        Form.DataGridView1.CurrentCell = Form.DataGridView1.Rows(0).Cells(1)
        AnswerMachineAdd("Gate", "1001", 1)
        Form.tsbtnChangeRoute.PerformClick()
        SelectRoute(1)
        Assert.Equal({"1 Gate 1001 West", "2 Store 1002 West"}, Rows())
    End Sub

    <Fact>
    Public Sub DeletesADeviceAfterTheConfirmation()
        Form.DataGridView1.CurrentCell = Form.DataGridView1.Rows(1).Cells(1)
        ' Answering Cancel leaves all three ids; the later AnswerMessage with no argument confirms
        ' and the delete goes ahead.
        Dim messages As List(Of String) = AnswerMessage(DialogResult.Cancel)
        Form.tsbtnDell.PerformClick()
        Assert.Equal("确定要删除设备 [ Store ]?", messages.Single())
        Assert.Equal("1,2,3", Query(File, "select id from MachineInfo"))
        AnswerMessage()
        Form.tsbtnDell.PerformClick()
        Assert.Equal("1,3", Query(File, "select id from MachineInfo"))
        Assert.Equal({"1 Gate 1001 East", "3 Hall 1003 East"}, Rows())
    End Sub

    <Fact>
    Public Sub AddsTheDevicesSeenMoreThanOnceInTheRecords()
        ' 1001 and 2001 each appear twice and 3001 once. 1001 is already a device, so only 2001 is
        ' expected to be added, with a count of one.
        Query(File, "insert into ReadRecord (DeviceNum, CardNum, ReadTime) values ('1001', 'A', '2026-01-01'), ('1001', 'B', '2026-01-01'), " & _
                    "('2001', 'A', '2026-01-01'), ('2001', 'B', '2026-01-01'), ('3001', 'A', '2026-01-01')")
        AnswerMachineAdd("2001", "2001", 0)
        Dim messages As List(Of String) = AnswerMessage()
        Form.ToolStripButton4.PerformClick()
        Assert.Equal("1001,1002,1003,2001", Query(File, "select MachineNumber from MachineInfo order by id"))
        Assert.Equal("共添加了1条数据！", messages.Single())
    End Sub

    <Fact>
    Public Sub GoesBack()
        ' Back is expected to close and dispose the form.
        Form.tsbtnBack.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub ToolbarIsOffWithoutTheMachineCheck()
        myMachConnect = False
        ' A separate form is needed because the shared one was shown with the flag True.
        Using f As New FrmDeviceGL
            f.Show()
            Assert.False(f.ToolStrip1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsTheDeviceNumberAndOffersToAddIt()
        Dim offered As String = Nothing
        ' An unknown number is expected to open FrmMachineAdd with it filled in; 1001 already
        ' exists and gives a message instead.
        Using New DeviceLine("COM3", "668899", "4321", "0")
            Answer("FrmMachineAdd", Sub(f As FrmMachineAdd)
                                        offered = f.TxtMachineNumber.Text
                                        f.Close()
                                    End Sub)
            Form.ToolStripButton1.PerformClick()
            Assert.Equal("4321", offered)
        End Using
        Using New DeviceLine("COM3", "668899", "1001", "0")
            Dim messages As List(Of String) = AnswerMessage()
            Form.ToolStripButton1.PerformClick()
            Assert.Equal("1001 号设备已存在！", messages.Single())
        End Using
        ' With no port set, the button is expected to stop with a message.
        Form.usbport.Text = ""
        Dim noPort As List(Of String) = AnswerMessage()
        Form.ToolStripButton1.PerformClick()
        Assert.Equal("请先设置串口号！", noPort.Single())
    End Sub

    <Fact>
    Public Sub MachineAddRefusesAnEmptyNumber()
        Using f As New FrmMachineAdd
            ' Shows btnAdd as a caller in add mode would. A route is chosen, so only the blank
            ' number fails CheckInput and no row is inserted.
            f.btnAdd.Visible = True
            f.Show()
            f.cmbRoute.SelectedIndex = 0
            Dim messages As List(Of String) = AnswerMessage()
            f.btnAdd.PerformClick()
            Assert.Equal("请输入设备号！", messages.Single())
            Assert.Equal("3", Query(File, "select count(*) from MachineInfo"))
        End Using
    End Sub
End Class
