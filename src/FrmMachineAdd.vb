''' <summary>
''' Adds a device (btnAdd) or changes a device's name, number and route (cmdSave); the caller shows
''' the button of the mode it wants.
''' </summary>
Public Class FrmMachineAdd

    Private Sub FrmMachineAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New ADODB.Recordset
        rs.Open("select * from route order by routeid", ConnDB.conn, 1, 1)
        For i As Integer = 1 To rs.RecordCount
            cmbRoute.Items.Add(New item(rs.Fields("routeid").Value, rs.Fields("routename").Value))
            rs.MoveNext()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Says what is missing and returns False when the device number or the route is not given.
    ''' </summary>
    Private Function CheckInput() As Boolean
        If TxtMachineNumber.Text.Trim = "" Then
            MessageBox.Show("请输入设备号！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        If cmbRoute.SelectedItem Is Nothing Then
            MessageBox.Show("请选择所属路线！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Return True
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If CheckInput() = False Then Exit Sub
        FrmDeviceGL.AdoCommand("insert into MachineInfo (MachineName, MachineNumber, grid) values (?, ?, ?)", _
            TxtMachineName.Text.Trim, TxtMachineNumber.Text.Trim, cmbRoute.SelectedItem.value).Execute()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If CheckInput() = False Then Exit Sub
        FrmDeviceGL.AdoCommand("update MachineInfo set MachineName = ?, MachineNumber = ?, grid = ? where id = ?", _
            TxtMachineName.Text.Trim, TxtMachineNumber.Text.Trim, cmbRoute.SelectedItem.value, txtID.Text).Execute()
        Me.Close()
    End Sub
End Class
