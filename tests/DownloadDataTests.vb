Imports System.IO.Ports

Public Class DownloadDataTests
    ''' <summary>
    ''' DeviceLine links its pseudo-terminal under this name in the current folder, and the program
    ''' opens it as its serial port.
    ''' </summary>
    Private Const Port As String = "COM7"

    <Fact>
    Public Sub ReadsTheDeviceNumberInBothForms()
        ' State lines are the device version, the device number, a clock offset in seconds, then
        ' one line per record.
        Using New DeviceLine(Port, "668899", "1234", "0")
            Assert.Equal("1234", GetMachNum(New SerialPort, Port))
        End Using
        Using New DeviceLine(Port, "668899", "12AB34CD", "0")
            Assert.Equal("12AB34CD", GetMachNum(New SerialPort, Port))
        End Using
    End Sub

    <Fact>
    Public Sub ReadsTheRecordCount()
        Using New DeviceLine(Port, "668899", "1234", "0", "1201100000 0012AB34", "1201113000 0012AB35", "1202080000 0012AB36")
            Assert.Equal("3", GetLogNum(New SerialPort, Port))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsTheRecords()
        ' A record line is month, day, hour, minute and second, then the card; 0102113005 becomes
        ' 01-02 11:30:05 of the current year, as the line holds no year.
        Using New DeviceLine(Port, "668899", "1234", "0", "0101100000 0012AB34", "0102113005 00C0FFEE")
            Assert.True(downLogFromDevice(New SerialPort, Port))
            Dim year As Integer = Now.Year
            Assert.Equal(2, cslng)
            Assert.Equal(6, DFlag)
            ' JLm holds the count at 0, the device number at 1 and records from 4 on; DeviceRecort
            ' joins these with CRLF, skipping slots 2 and 3.
            Assert.Equal("2", JLm(0))
            Assert.Equal("1234", JLm(1))
            Assert.Equal(year & "-01-01 10:00:00" & "000" & "0012AB34" & "0", JLm(4))
            Assert.Equal(year & "-01-02 11:30:05" & "000" & "00C0FFEE" & "0", JLm(5))
            Assert.Equal("2" & vbCrLf & "1234" & vbCrLf & JLm(4) & vbCrLf & JLm(5) & vbCrLf, DeviceRecort)
        End Using
    End Sub

    <Fact>
    Public Sub StopsOnAShortCountReply()
        ' The device process inherits this variable when DeviceLine starts it, so it is cleared
        ' right after construction to keep later devices from seeing it.
        Environment.SetEnvironmentVariable("DEVICE_SHORT_REPLY", "18")
        Using New DeviceLine(Port, "668899", "1234", "0", "0101100000 0012AB34")
            Environment.SetEnvironmentVariable("DEVICE_SHORT_REPLY", Nothing)
            ' AnswerMessage must run before the box shows, since its timer answers the box while
            ' the call waits; each list catches one box, hence the second call.
            Dim messages As List(Of String) = AnswerMessage()
            Assert.False(downLogFromDevice(New SerialPort, Port))
            Assert.Equal("通讯中断", messages.Single())
            messages = AnswerMessage()
            Assert.Equal("", GetLogNum(New SerialPort, Port))
            Assert.Equal("通信中断", messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ClearsTheRecordsOnBothVersionsAndTurnsTheAlarmOff()
        For Each version As String In {"668899", "668898"}
            Using New DeviceLine(Port, version, "1234", "0", "1201100000 0012AB34")
                Assert.True(Dellog(New SerialPort, Port))
                ' Dellog leaves the version it read in divceVersion.
                Assert.Equal(version, divceVersion)
                Assert.Equal("0", GetLogNum(New SerialPort, Port))
                Assert.True(SetAlerts(New SerialPort, Port))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SetsTheClockAndReadsItBack()
        For Each version As String In {"668899", "668898"}
            ' The device's clock starts a day off.
            Using New DeviceLine(Port, version, "1234", "86400")
                Dim deviceTime As String = ""
                ' With the clock a day off, gettimeS returns False until setTime writes the PC's
                ' time.
                Assert.False(gettimeS(New SerialPort, Port, deviceTime))
                Assert.True(setTime(New SerialPort, Port))
                Assert.True(gettimeS(New SerialPort, Port, deviceTime))
                Assert.InRange(Math.Abs(DateDiff("s", deviceTime, Now)), 0, 5)
                Assert.True(setTime_9(New SerialPort, Port))
                Assert.True(gettimeS(New SerialPort, Port, deviceTime))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SetsTheDeviceNumber()
        Using New DeviceLine(Port, "668899", "1234", "0")
            Assert.True(SetDevicenum(New SerialPort, Port, "5678"))
            Assert.Equal("5678", GetMachNum(New SerialPort, Port))
        End Using
    End Sub

    <Fact>
    Public Sub FindsNoDeviceOnAnEmptyPort()
        ' No DeviceLine links COM8, so connecting fails and the number read is empty.
        Assert.False(ConnectDivce(New SerialPort, "COM8"))
        Assert.Equal("", GetMachNum(New SerialPort, "COM8"))
    End Sub
End Class
