''' <summary>
''' Lists devices from MachineInfo, each joined to its route, in a grid filtered by the route chosen
''' in a tree, and lets the user add, rename, delete or re-route them. Load sets the UI culture and
''' captions, then builds the route tree; selecting a tree node reloads the grid through LoadDevice.
''' Every LoadDevice call is followed by DataGVBcolor to repaint the cells. SelectionChanged keeps
''' mySelRow and mySelCol current, and the edit, delete and change-route handlers read that row's
''' cells by index. Writes go through AdoCommand on the shared ADO connection, while LoadDevice
''' reads through its own OleDb connection built from constr.
''' </summary>
Public Class FrmDeviceGL

    ''' <summary>
    ''' Declared without a type, so it is an Object and the getstring calls on it are late-bound at
    ''' run time.
    ''' </summary>
    Dim rm
    ''' <summary>
    ''' Index of the grid's current cell, kept by SelectionChanged and reset to 0 when there is no
    ''' current cell.
    ''' </summary>
    Dim mySelRow As Integer, mySelCol As Integer
    Public Sub New()
        ' Created before InitializeComponent and Load, so the captions read in Load can be looked
        ' up.
        rm = New System.Resources.ResourceManager("quadano.FrmDeviceGL", System.Reflection.Assembly.GetExecutingAssembly())
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Needs a selected node once the tree has any nodes, because the node's ToolTipText decides
    ''' whether the query is filtered.
    ''' </summary>
    Public Sub LoadDevice()
        Dim dt_all As DataTable
        Dim selectSql1, routeFilter As String

        Dim cmd1 As New OleDb.OleDbCommand()
        Dim da1 As OleDb.OleDbDataAdapter
        Dim cn As New OleDb.OleDbConnection(constr)
        cn.Open()
        Dim route_id As String
        If TreeViewRoute.Nodes.Count = 0 Then
            ' The connection is already open at this point, so the early exit has to close it
            ' itself.
            cn.Close()
            Exit Sub
        End If

        ' Route nodes carry their route id in ToolTipText; the root node has none, so selecting it
        ' gives an empty id and lists all devices.
        route_id = TreeViewRoute.SelectedNode.ToolTipText

        If route_id = "" Then
            routeFilter = ""

        Else
            routeFilter = "and t1.grid =?"
        End If

        ' The first column is a running number: a subquery counts the MachineInfo ids not above
        ' this row's id. Ids 3, 7 and 9 give 1, 2 and 3. The count ignores the route filter, so
        ' with only id 7 shown its number is still 2. The inner join leaves out machines whose
        ' grid matches no route.
        selectSql1 = "SELECT (Select count(id) from MachineInfo AS T2 where T2.id<= T1.id) as [" & rm.getstring("str7") & "], MachineName as  [" & rm.getstring("str8") & "],MachineNumber as  [" & rm.getstring("str9") & "],route.routename  as  [" & rm.getstring("str10") & "],t1.id as id FROM MachineInfo as t1,route  where t1.grid=route.routeid  " & routeFilter & " order by  ID"

        cmd1.CommandText = selectSql1
        cmd1.Connection = cn
        If route_id <> "" Then
            ' OleDb binds '?' by position, so the parameter is added only when the filter text
            ' that holds the placeholder was appended.
            cmd1.Parameters.AddWithValue("?", route_id)
        End If

        da1 = New OleDb.OleDbDataAdapter(cmd1)
        dt_all = New DataTable
        da1.Fill(dt_all)

        DataGridView1.DataSource = dt_all
        DataGridView1.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Widths and ReadOnly flags are set by index, so they assume the five columns arrive in
        ' the select's order.
        DataGridView1.Columns(0).Width = 40
        DataGridView1.Columns(1).Width = 150
        DataGridView1.Columns(2).Width = 100
        DataGridView1.Columns(3).Width = 150
        ' Column 4 holds the id and is hidden (a zero width is refused here). Delete and
        ' change-route read it by index, so the column order in the select must stay as it is.
        DataGridView1.Columns(4).Visible = False
        '禁用修改序号，设备号，所属路线列可编辑。
        DataGridView1.Columns(0).ReadOnly = True
        DataGridView1.Columns(2).ReadOnly = True
        DataGridView1.Columns(3).ReadOnly = True
        DataGridView1.Columns(4).ReadOnly = True
        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        cn.Close()
    End Sub

    Private Sub FrmDeviceGL_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        FrmMain.Focus()
        Me.Dispose()
    End Sub

    Private Sub FrmDeviceGL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Before the form is maximized, it is centred from its current size. The grid and tree are
        ' then sized using a 31-pixel bottom margin, while Resize uses 50.
        Me.Top = (My.Computer.Screen.Bounds.Height - Me.Height) / 2
        Me.Left = (My.Computer.Screen.Bounds.Width - Me.Width) / 2

        Me.WindowState = FormWindowState.Maximized
        DataGridView1.Height = Me.Height - DataGridView1.Top - 31
        DataGridView1.Width = Me.Width - DataGridView1.Left - 10
        TreeViewRoute.Height = Me.Height - TreeViewRoute.Top - 31

        '------------------
        Dim LanguageInfo As String = ""
        ' The culture must be set before the getstring calls, because the resource lookup uses the
        ' thread's current UI culture.
        Dim myLanguage As String = GetConfigInfo("system", "Language", LanguageInfo, "myconfig.xml")
        Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(myLanguage)
        Me.Text = rm.getstring("str0")
        ToolStripLabel1.Text = rm.getstring("str1")
        ToolStripButton1.Text = rm.getstring("str2")
        tsbtnAddDevice.Text = rm.getstring("str3")
        tsbtnDell.Text = rm.getstring("str4")
        tsbtnChangeRoute.Text = rm.getstring("str5")
        tsbtnBack.Text = rm.getstring("str6")
        ' The whole toolbar is usable only while myMachConnect is True.
        ToolStrip1.Enabled = myMachConnect
        '-----------------
        usbport.Text = GetConfigInfo("system", "USBPort", LanguageInfo, "myconfig.xml")
        If usbport.Text <> "" Then
            ' A port number such as "3" becomes Tag "COM3", which the read-device button passes to
            ' GetMachNum. If the number is blank, Tag stays unset and that button refuses to run.
            usbport.Tag = "COM" & usbport.Text
        End If

        ' This runs before the tree is filled, so LoadDevice returns at once when the tree has no
        ' nodes. Selecting the root node in loadTreeViewRoute then loads the grid through
        ' AfterSelect.
        Me.LoadDevice()
        Me.DataGVBcolor()
        loadTreeViewRoute()  '加载路线
        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If
        Me.DataGridView1.FirstDisplayedScrollingRowIndex = Me.DataGridView1.Rows.Count - 1

        '-----------------
    End Sub
    ''' <summary>
    ''' Adds a root node with a resource caption and one child per route row, storing RouteId in the
    ''' child's ToolTipText. Nodes are appended to whatever the tree already holds.
    ''' </summary>
    Public Sub loadTreeViewRoute()
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Dim myNode As System.Windows.Forms.TreeNode
        Dim i As Integer
        On Error GoTo err
        TreeViewRoute.Nodes.Add(rm.getstring("str16"))
        TreeViewRoute.ImageIndex = 5
        TreeViewRoute.SelectedImageIndex = 5
        sql = "select * from  route order by routeid"
        ' Opened keyset (1) and read-only (1) so that RecordCount is filled in, which the counted
        ' loop below depends on.
        rs.Open(sql, ConnDB.conn, 1, 1)

        If rs.RecordCount > 0 Then
            For i = 1 To rs.RecordCount
                myNode = New System.Windows.Forms.TreeNode
                myNode.Text = rs.Fields("routename").Value

                myNode.ImageIndex = 0
                myNode.SelectedImageIndex = 0
                myNode.ToolTipText = rs.Fields("RouteId").Value
                TreeViewRoute.Nodes(0).Nodes.Add(myNode)
                myNode = Nothing
                rs.MoveNext()
            Next
        End If
        rs.Close()
        rs = Nothing
        If TreeViewRoute.Nodes.Count = 0 Then
            Exit Sub
        End If

        ' Setting SelectedNode raises AfterSelect, which clears the grid's columns and reloads all
        ' devices.
        TreeViewRoute.SelectedNode = TreeViewRoute.Nodes(0)
        TreeViewRoute.ExpandAll()
        Exit Sub
err:
        MsgBox(Err.Description, MsgBoxStyle.Critical, rm.getstring("str8"))
    End Sub

    ''' <summary>
    ''' Saves an edited device name, keyed by the MachineNumber in the row at mySelRow. When
    ''' LoginJiBie is "C" or the name cell is null, nothing is written, though the grid keeps
    ''' whatever was typed.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        Dim updateJqSql As String, newMachName As String, newMachNum As String
        Dim FildName As String

        FildName = "MachineName"
        If LoginJiBie = "C" Then
            Exit Sub
        End If
        If IsDBNull(DataGridView1.Rows(mySelRow).Cells(1).Value) = True Then
            Exit Sub
        End If
        newMachName = DataGridView1.Rows(mySelRow).Cells(1).Value
        newMachNum = DataGridView1.Rows(mySelRow).Cells(2).Value
        ' Only MachineName is updated. The arguments to AdoCommand fill the placeholders in order:
        ' name first, then number.
        updateJqSql = "update Machineinfo set " & FildName & " =? where MachineNumber=?"
        AdoCommand(updateJqSql, newMachName, newMachNum).Execute()


    End Sub

    ''' <summary>
    ''' When CurrentCell is Nothing, for example while the grid is being cleared or rebound, the
    ''' error branch resets both indexes to 0.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        On Error GoTo L1
        '获取行
        mySelRow = DataGridView1.CurrentCell.RowIndex
        '获取某行某列
        mySelCol = DataGridView1.CurrentCell.ColumnIndex

        Exit Sub
L1:
        mySelCol = 0
        mySelRow = 0
    End Sub


    ''' <summary>
    ''' Asks for confirmation showing the device name, deletes by the hidden id in column 4, then
    ''' deletes the bound row's DataRowView so the grid drops it without a reload.
    ''' </summary>
    Private Sub tsbtnDell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnDell.Click
        Dim DeviceId As String, delJQSQL As String
        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If
        If MessageBox.Show(rm.getstring("str11") & DataGridView1.Rows(mySelRow).Cells(1).Value & " ]?", rm.getstring("str12"), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
            Exit Sub
        End If
        DeviceId = DataGridView1.Rows(mySelRow).Cells(4).Value
        delJQSQL = "delete from machineinfo where id=?"
        AdoCommand(delJQSQL, DeviceId).Execute()
        DataGridView1.Rows(mySelRow).DataBoundItem.Delete()

    End Sub


    ''' <summary>
    ''' Builds a command on ConnDB.conn with one input adVarWChar parameter per value, bound by
    ''' position. The size is the value's length but at least 1, so "AB12" gets 4 and an empty
    ''' string gets 1. Callers either Execute it or open a recordset from it.
    ''' </summary>
    Friend Shared Function AdoCommand(ByVal sql As String, ByVal ParamArray values() As String) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = ConnDB.conn
        cmd.CommandText = sql
        For Each v As String In values
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(v)), v))
        Next
        Return cmd
    End Function

    Private Sub tsbtnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnBack.Click
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Opens FrmMachineAdd filled with the selected row's id, name and number and with Save shown.
    ''' Whatever the dialog's result, the grid is reloaded afterwards.
    ''' </summary>
    Private Sub tsbtnChangeRoute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnChangeRoute.Click
        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim mName As String, mNum As String
        Dim f As FrmMachineAdd

        mName = DataGridView1.Rows(mySelRow).Cells(1).Value
        mNum = DataGridView1.Rows(mySelRow).Cells(2).Value

        f = New FrmMachineAdd
        f.txtID.Text = DataGridView1.Rows(mySelRow).Cells(4).Value
        f.TxtMachineName.Text = mName
        f.TxtMachineNumber.Text = mNum
        f.cmdSave.Visible = True
        f.ShowDialog()
        Me.LoadDevice()
        Me.DataGVBcolor()
    End Sub
    ''' <summary>
    ''' Paints every cell's style one by one, so the cost grows with rows times columns. It is
    ''' called after each reload and after each sort.
    ''' </summary>
    Public Sub DataGVBcolor()
        Dim i As Integer
        For i = 0 To Me.DataGridView1.Rows.Count - 1
            For j As Integer = 0 To Me.DataGridView1.Columns.Count - 1
                Me.DataGridView1.Rows(i).Cells(j).Style.BackColor = Color.PowderBlue
            Next
        Next
    End Sub
    Private Sub tsbtnAddDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnAddDevice.Click
        Dim f As FrmMachineAdd
        f = New FrmMachineAdd
        f.btnAdd.Visible = True

        f.ShowDialog()

        Me.LoadDevice()
        Me.DataGVBcolor()

    End Sub
    Private Sub DataGridView1_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.Sorted
        Me.DataGVBcolor()
    End Sub

    ''' <summary>
    ''' Reads the number of the device attached to the configured serial port. If that number is not
    ''' yet in MachineInfo, it opens the add form with the number as both name and number; otherwise
    ''' it shows a message. Either way the grid is reloaded and scrolled to the last row.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim f As FrmMachineAdd
        Dim comport As New System.IO.Ports.SerialPort
        Dim MachNum As String, rs As ADODB.Recordset, sql As String

        If usbport.Text.Trim = "" Then
            MessageBox.Show(rm.getstring("str13"), rm.getstring("str12"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        MachNum = DownloadData.GetMachNum(comport, usbport.Tag)
        If MachNum = "" Then
            MessageBox.Show(rm.getstring("str14"), rm.getstring("str12"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        rs = New ADODB.Recordset()

        sql = "select * from MachineInfo where MachineNumber=?"
        ' The command already carries the connection, so none is passed to Open.
        rs.Open(AdoCommand(sql, MachNum), , 1, 1)
        If rs.RecordCount = 0 Then
            f = New FrmMachineAdd
            f.btnAdd.Visible = True
            f.TxtMachineNumber.Text = MachNum
            f.TxtMachineName.Text = MachNum
            f.ShowDialog()
        Else
            MessageBox.Show(MachNum & rm.getstring("str15"), rm.getstring("str12"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If
        rs.Close()
        Me.LoadDevice()
        Me.DataGVBcolor()
        If DataGridView1.Rows.Count = 0 Then
            Exit Sub
        End If
        Me.DataGridView1.FirstDisplayedScrollingRowIndex = Me.DataGridView1.Rows.Count - 1
    End Sub

    Private Sub FrmDeviceGL_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DataGridView1.Height = Me.Height - DataGridView1.Top - 50
        DataGridView1.Width = Me.Width - DataGridView1.Left - 10
        TreeViewRoute.Height = Me.Height - TreeViewRoute.Top - 50
    End Sub

    Private Sub TreeViewRoute_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewRoute.AfterSelect

        ' Drops the previous columns before LoadDevice rebinds the grid and formats it again by
        ' index.
        DataGridView1.Columns.Clear()
        LoadDevice()
        DataGVBcolor()
    End Sub

    ''' <summary>
    ''' Looks for DeviceNum values that occur more than once in ReadRecord and are missing from
    ''' MachineInfo, offers the add form for each, and reports how many were saved. A device that
    ''' occurs only once is never offered.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Dim MachNum As String, intcount As Integer, i As Integer
        Dim rs, rs2 As New ADODB.Recordset
        intcount = 0
        i = 0
        Dim sql As String


        rs2.Open("select DeviceNum from ReadRecord  group by DeviceNum having count(*) > 1", ConnDB.conn, 1, 1)

        If rs2.RecordCount > 0 Then
            For i = 0 To rs2.RecordCount - 1
                MachNum = rs2.Fields("DeviceNum").Value
                sql = "select * from MachineInfo where MachineNumber=?"
                ' The same recordset is reused for every device, which is why it is closed before
                ' the next pass.
                rs.Open(AdoCommand(sql, MachNum), , 1, 1)
                If rs.RecordCount = 0 Then
                    Dim f As FrmMachineAdd = New FrmMachineAdd

                    f.btnAdd.Visible = True
                    f.TxtMachineNumber.Text = MachNum
                    f.TxtMachineName.Text = MachNum
                    f.ShowDialog()
                    ' Counted only when the user saved.
                    If f.DialogResult = DialogResult.OK Then intcount = intcount + 1
                End If

                rs.Close()
                ' The grid is reloaded after every device, including ones that were already
                ' registered.
                LoadDevice()
                DataGVBcolor()
                If DataGridView1.Rows.Count > 0 Then
                    Me.DataGridView1.FirstDisplayedScrollingRowIndex = Me.DataGridView1.Rows.Count - 1
                End If

                rs2.MoveNext()
            Next
        End If
        rs2.Close()

        MsgBox("共添加了" & intcount & "条数据！", MsgBoxStyle.OkOnly, "提示")

        Exit Sub

    End Sub
End Class
