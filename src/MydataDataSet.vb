''' <summary>
''' Typed DataSet over the PatrolTime table.
''' </summary>
Public Class MydataDataSet
    Inherits DataSet

    ''' <summary>
    ''' The constructor adds this same object to Tables, so Tables("PatrolTime") and this field are
    ''' one table.
    ''' </summary>
    Public ReadOnly PatrolTime As New PatrolTimeDataTable

    Public Sub New()
        DataSetName = "MydataDataSet"
        Tables.Add(PatrolTime)
    End Sub

    Public Class PatrolTimeDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "PatrolTime"
            ' DataAdapter.Fill matches the result columns of FillBy's SELECT to these columns by
            ' name.
            Columns.Add("id", GetType(Integer))
            Columns.Add("routeid", GetType(Integer))
            Columns.Add("BeginTime", GetType(Date))
            Columns.Add("EndTime", GetType(Date))
        End Sub
    End Class
End Class

Namespace MydataDataSetTableAdapters

    Public Class PatrolTimeTableAdapter
        Inherits ComponentModel.Component

        ''' <summary>
        ''' The table has no primary key, so while this stays False a second FillBy adds every row
        ''' again after the first ones.
        ''' </summary>
        Public ClearBeforeFill As Boolean

        ''' <summary>
        ''' Reads every PatrolTime row over constr and returns how many were read.
        ''' </summary>
        Public Function FillBy(ByVal dataTable As MydataDataSet.PatrolTimeDataTable) As Integer
            ' Each call opens its own connection from constr, and the Using block closes it again.
            Using connection As New OleDb.OleDbConnection(constr)
                connection.Open()
                Dim command As New OleDb.OleDbCommand With {.CommandText = "SELECT id, routeid, BeginTime, EndTime FROM PatrolTime", .Connection = connection}
                If ClearBeforeFill Then dataTable.Clear()
                ' Fill gives the number of rows added, and that count is returned as the
                ' function's value.
                FillBy = New OleDb.OleDbDataAdapter(command).Fill(dataTable)
            End Using
        End Function
    End Class
End Namespace
