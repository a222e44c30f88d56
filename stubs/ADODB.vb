' Stand-in for ADODB (ActiveX Data Objects, a COM library that does not run here). Only what the
' program calls, built on the OleDb stand-in.
Imports System.Data.OleDb

Namespace Global.ADODB

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Class Connection
        Friend Db As OleDbConnection

        Public Sub Open(ByVal connectionString As String)
            Dim opening As New OleDbConnection(connectionString)
            opening.Open()
            Db = opening
        End Sub

        Public Sub Close()
            Db.Close()
            Db = Nothing
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

    ''' <summary>
    ''' A static recordset: Open reads every row, so RecordCount is the real count.
    ''' </summary>
    Public Class Recordset
        Private Rows As DataTable
        Private Position As Integer

        ''' <summary>
        ''' cursorType and lockType are ignored and every row is read at once, so RecordCount is the
        ''' full count for any cursor; in ADO a forward-only cursor can report -1.
        ''' </summary>
        Public Sub Open(ByVal source As Object, Optional ByVal activeConnection As Connection = Nothing, _
                        Optional ByVal cursorType As Integer = -1, Optional ByVal lockType As Integer = -1)
            Dim command As OleDbCommand
            If TypeOf source Is Command Then
                command = DirectCast(source, Command).ToOleDb()
            Else
                command = New OleDbCommand With {.CommandText = source, .Connection = activeConnection.Db}
            End If
            Rows = New DataTable
            Call New OleDbDataAdapter(command).Fill(Rows)
            Position = 0
        End Sub

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return Rows.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields(ByVal name As String) As Field
            Get
                Return New Field With {.Value = Rows.Rows(Position)(name)}
            End Get
        End Property

        Public Sub MoveNext()
            Position += 1
        End Sub

        Public Sub Close()
            Rows = Nothing
        End Sub
    End Class

    Public Class Parameter
        Public Value As Object
    End Class

    Public Class ParameterList
        Friend ReadOnly Items As New List(Of Parameter)

        Public Sub Append(ByVal parameter As Parameter)
            Items.Add(parameter)
        End Sub
    End Class

    ''' <summary>
    ''' Parameters bind to the ? marks of CommandText in the order they were appended.
    ''' </summary>
    Public Class Command
        Public ActiveConnection As Connection
        Public CommandText As String
        Public ReadOnly Parameters As New ParameterList

        ''' <summary>
        ''' Only value is kept; name, type, direction and size are ignored here, while ADO uses them
        ''' to bind the parameter.
        ''' </summary>
        Public Function CreateParameter(ByVal name As String, ByVal type As DataTypeEnum, ByVal direction As ParameterDirectionEnum, _
                                        ByVal size As Integer, ByVal value As Object) As Parameter
            Return New Parameter With {.Value = value}
        End Function

        Friend Function ToOleDb() As OleDbCommand
            Dim command As New OleDbCommand With {.CommandText = CommandText, .Connection = ActiveConnection.Db}
            For Each parameter As Parameter In Parameters.Items
                command.Parameters.AddWithValue("?", parameter.Value)
            Next
            Return command
        End Function

        Public Sub Execute()
            ToOleDb().ExecuteNonQuery()
        End Sub
    End Class
End Namespace
