Imports Mono.Data.Sqlite
Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestSupport

    ''' <summary>
    ''' Copies the shipped empty database, runs the given SQL on it and connects the program to it
    ''' through myconfig.xml.
    ''' </summary>
    Function UseDatabase(ByVal ParamArray sql() As String) As String
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "mydata.mdb"), file, True)
        For Each s As String In sql
            Query(file, s)
        Next
        WriteConfigInfo("system", "DBType", "ACCESS", "myconfig.xml")
        WriteConfigInfo("system", "AccessDbPath", file, "myconfig.xml")
        DisconnMyDB()
        Assert.True(connMyDb())
        Return file
    End Function

    ''' <summary>Runs sql on the database file and returns the first column of its rows, joined by ",".</summary>
    Function Query(ByVal file As String, ByVal sql As String) As String
        Using connection As New SqliteConnection("Data Source=" & file), command As New SqliteCommand(sql, connection)
            connection.Open()
            Dim values As New List(Of String)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    values.Add(reader(0).ToString())
                End While
            End Using
            Return String.Join(",", values)
        End Using
    End Function

    ''' <summary>How many of this process's open files are the given file.</summary>
    Function OpenHandles(ByVal file As String) As Integer
        Return IO.Directory.GetFiles("/proc/self/fd").Count(Function(fd) Mono.Unix.UnixPath.TryReadLink(fd) = file)
    End Function

    ''' <summary>
    ''' Once a visible form of the given type name opens (a dialog or message box), runs answer on it.
    ''' </summary>
    Function Answer(ByVal typeName As String, ByVal respond As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.GetType().Name = typeName AndAlso f.Visible Then
                                           timer.Stop()
                                           respond(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Answers the next message box with OK and gives back its text through the returned list.</summary>
    Function AnswerMessage(Optional ByVal result As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Answer("MessageBoxForm", Sub(f)
                                     texts.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                     f.DialogResult = result
                                 End Sub)
        Return texts
    End Function
End Module

''' <summary>
''' The device stand-in on a pseudo-terminal named port in the current folder, from the given state
''' file lines; Dispose stops it.
''' </summary>
Class DeviceLine
    Implements IDisposable
    Public ReadOnly StateFile As String = IO.Path.GetTempFileName()
    Private ReadOnly Socat As Process

    Sub New(ByVal port As String, ByVal ParamArray state() As String)
        IO.File.WriteAllLines(StateFile, state)
        Dim device As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Device.exe")
        Socat = Process.Start("socat", "PTY,link=" & port & ",raw,echo=0 EXEC:""mono " & device & " " & StateFile & """")
        Dim started As Date = Now
        While Not IO.File.Exists(port) AndAlso Now < started.AddSeconds(10)
            Threading.Thread.Sleep(50)
        End While
        Threading.Thread.Sleep(1000)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Socat.Kill()
        Socat.WaitForExit()
    End Sub
End Class
