' Builds the program's database connection and holds its shared login and permission globals.
' connMyDb reads the database type and settings from myconfig.xml through GetConfigInfo, decodes
' the SQL Server values with Chan, builds an OLE DB connection string for SQL Server or Access,
' and opens the shared conn. connMyDb must succeed before other code uses conn or trusts isConnDb,
' and DisconnMyDB closes that same connection.
Imports ADODB
Module ConnDB

    ''' <summary>
    ''' Connection string last built by connMyDb.
    ''' </summary>
    Public constr As String
    Private rs As New Recordset
    Public myGrid As String
    Public conn As New Connection
    ''' <summary>
    ''' Set by connMyDb to "SQL" or "ACCESS", following the DBType setting.
    ''' </summary>
    Public MySql As String  '当前系统链接数据库为''SQL Server'，'ACCESS'


    ''' <summary>
    ''' True only after connMyDb has opened conn; cleared when the open fails.
    ''' </summary>
    Public isConnDb As Boolean                  '是否可以数据库操作
    '全局变量
    Public LoginUserAccount As String
    Public LoginUserName As String
    Public LoginJiBie As String
    Public isLogin As Boolean
    Public mySysTemSet As Boolean               '判断是否有系统设置权限 
    Public myBackUpData As Boolean              '判断是否有备份数据是否有权限 
    Public myUserSet As Boolean                 '用户权限设置权限
    Public myInitSysTem As Boolean             '初试化系统权限
    Public myMachConnect As Boolean            '判断当前机器标识是否符合系统
    Public mycardset As Boolean                 'ID卡设置
    Public myRouteSet As Boolean                '路线设置权限
    Public myGroupSet As Boolean                '班组设置
    Public myReportLook As Boolean              '报表查看权限
    Public myReportStr1 As String = ""
    Public myReportStr2 As String = ""
    Public myReportStr3 As String = ""
    Public myReportStr4 As String = ""
    Public myPlanSet As Boolean
    Public myDbset As Boolean
    Public myClearOldRecord As Boolean                 '定期清理数据设置
    Public myDelRecprd As Boolean                 '删除指定记录
    Public myExportData As Boolean                 '导出数据权限
    Public myPlanDelorAdd As Boolean '添加计划或者删除计划权限

    '获取指定用户的权限
    Public Sub Getquanx(ByVal LoginUserAccount As String)
        Dim sql As String = ""
        Dim rsd As New Recordset
        Try

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Public Function connMyDb() As Boolean
        On Error GoTo Err
        Dim myAccessDbPath As String
        Dim DBConfig As String = ""
        Dim mydbstr As String
        ' DBConfig stays empty and is passed as the value argument of every config read.
        mydbstr = GetConfigInfo("system", "DBType", DBConfig, "myconfig.xml")
        Dim myxmlservername, myxmluser, myxmlpass, myxmldbname As String
        ' Only the exact value "SQL" selects SQL Server; any other value, including an empty one,
        ' selects Access.
        If mydbstr = "SQL" Then
            MySql = "SQL"
            myxmlservername = GetConfigInfo("system", "SQLServerName", DBConfig, "myconfig.xml")
            myxmluser = GetConfigInfo("system", "SQLUser", DBConfig, "myconfig.xml")
            myxmlpass = GetConfigInfo("system", "SQLpws", DBConfig, "myconfig.xml")
            myxmldbname = GetConfigInfo("system", "SQLDBName", DBConfig, "myconfig.xml")
            ' Each stored value goes through Chan with jm False, which lowers every character code
            ' by two before it enters the string.
            constr = "Provider=SQLOLEDB.1;" _
                                    + "Password=" & Chan(myxmlpass, False) & ";" _
                                    + "Persist Security Info=True;" _
                                    + "User ID=" & Chan(myxmluser, False) & ";" _
                                    + "Initial Catalog=" & Chan(myxmldbname, False) & ";" _
                                    + "Data Source=" & Chan(myxmlservername, False) & ";" & ""
        Else
            MySql = "ACCESS"
            myAccessDbPath = GetConfigInfo("system", "AccessDbPath", DBConfig, "myconfig.xml")
            ' In VB, a string compared equal to Nothing is also true when it is empty, so a blank
            ' setting falls back to the default file under the startup folder.
            If myAccessDbPath = Nothing Then
                myAccessDbPath = Application.StartupPath & "\data\mydata.mdb"
            End If
            constr = "provider=Microsoft.Jet.OLEDB.4.0;data source=" & myAccessDbPath & ""
        End If

        ' An error from any step above, including this open, jumps to the Err label.
        conn.Open(constr)

        isConnDb = True
        Return True
' Reached only through the error handler, so the flag is cleared and False is returned.
Err:
        If Err.Number <> 0 Then
            isConnDb = False
            Return False
        End If
    End Function
    '断开数据库连接
    Public Sub DisconnMyDB()
        ' Errors from Close are ignored, so calling this when conn is not open just returns.
        On Error GoTo Err
        conn.Close()
        Exit Sub
Err:
    End Sub


    Public Sub connOELDb()
    End Sub

    Public Sub TimeDelay(ByRef Interval As Double)
        ' 程序延时函数
        ' 以时钟脉冲个数为度量，1000 为1秒
        Dim StartTime As DateTime = DateTime.Now
        Dim EndTime As Double
        ' One tick is 100 nanoseconds, so 10000 ticks make one millisecond and Interval counts
        ' milliseconds; Interval 1000 gives 10,000,000 ticks, one second.
        EndTime = Interval * 10000
        Do While (DateTime.Now.Ticks - StartTime.Ticks < EndTime)
            ' DoEvents keeps the window processing messages during the busy wait.
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Shifts every character code by two: down when jm is False, up when True. For example "ce"
    ''' with False gives "ac", and "ac" with True gives "ce", so the two modes undo each other. An
    ''' empty string returns empty.
    ''' </summary>
    Public Function Chan(ByVal str As String, ByVal jm As Boolean) As String
        Dim i As Long
        Dim strValue As String = ""
        Const myAcc As Byte = 2
        If Len(str) > 0 Then
            For i = 1 To Len(str)
                If IsNothing(jm) Or jm = False Then
                    strValue = strValue + ChrW(AscW(Mid(str, i, 1)) - myAcc)
                Else
                    strValue = strValue + ChrW(AscW(Mid(str, i, 1)) + myAcc)
                End If
            Next
        Else
            strValue = ""
            Return strValue
        End If
        Return strValue
    End Function

    '获取系统配置文件信息
    Public Function GetConfigInfo(ByVal aSection As String, ByVal aKey As String, _
               ByVal aValue As String, ByVal aFileName As String) As String

        ' An empty section or file name returns "" without opening the file.
        If aSection = "" Then Return ""
        If aFileName = "" Then Return ""
        Dim XMLFile As New clsXMLCfgFile(aFileName)
        ' The result of clsXMLCfgFile.GetConfigInfo is indexed, and its second element is returned
        ' as text.
        Return XMLFile.GetConfigInfo(aSection, aKey, aValue)(1).ToString()
    End Function


    '写入系统配置信息
    Public Function WriteConfigInfo(ByVal aSection As String, ByVal aKey As String, ByVal aValue As String, _
                                    aFileName As String) As Boolean
        ' An empty section or file name returns False without writing.
        If aSection = "" Then Return False
        If aFileName = "" Then Return False
        Dim XMLFile As New clsXMLCfgFile(aFileName)
        Return XMLFile.WriteConfigInfo(aSection, aKey, aValue)

    End Function

    ''' <summary>
    ''' Pairs a stored value with display text; ToString returns the text, so list controls show the
    ''' text while the value stays available.
    ''' </summary>
    Public Class item

        ' --------------------- Class level Data members -------------------
        Public text As String, value As String
        ' --------------------------- Constructor --------------------------
        Sub New(ByVal v As String, ByVal t As String)
            value = v ' the value to be written to the output file
            text = t ' display text to identify this item
        End Sub ' New
        ' ---------------------- Public interface --------------------------
        Public Overrides Function ToString() As String
            ' Override inherited ToString to Return the specified text
            Return text
        End Function
    End Class
End Module
