' Talks to a device on a serial port using short byte commands at 9600 baud, 8 data bits, 1 stop
' bit and no parity. Each public operation first calls ConnectDivce, which opens the port and
' sends a probe. The port is accepted only if the reply decodes to "668899" or "668898", and that
' value is stored in divceVersion so later steps can pick their timing and frame layout. Each
' operation then writes a command, waits a fixed delay and reads whatever bytes have arrived. It
' turns them into hex text with Bar1 or Rec1, then writes &HED and closes the port.
' downLogFromDevice fills the shared JLm, DeviceRecort, cslng and DFlag for other code to read.
Imports System.IO.Ports
Module DownloadData
    ''' <summary>
    ''' Single-byte send buffer shared by ConnectDivce and most commands; each of those methods
    ''' re-dims it before use, so it never carries a value between calls.
    ''' </summary>
    Private sEnd(0) As Byte
    Private ShuJu(90000) As String '存放记录
    ''' <summary>
    ''' Filled by downLogFromDevice: index 0 holds the record count, index 1 the machine number, and
    ''' records start at index 4. Indexes 2 and 3 are not written in this module.
    ''' </summary>
    Public JLm(60000) As String
    ''' <summary>
    ''' Text form of the same download: count, machine number, then one record per line, each ending
    ''' in CRLF.
    ''' </summary>
    Public DeviceRecort As String = ""
    ''' <summary>
    ''' Zero while a download runs; afterwards it is the next free JLm index, which is 4 plus the
    ''' record count.
    ''' </summary>
    Public DFlag As Long
    Private cardinfo(,) As String
    ''' <summary>
    ''' Number of records kept by the last downLogFromDevice call; it is reset to zero at the start
    ''' of every download.
    ''' </summary>
    Public cslng As Integer
    ''' <summary>
    ''' Refreshed by VerC1 on every probe, so it always reflects the most recent successful or
    ''' failed ConnectDivce call.
    ''' </summary>
    Public divceVersion As String

    Public Function GetDevicePort(ByVal SerialPort1 As SerialPort) As String
        ' Ports are tried in the order GetPortNames returns them, and the first one that answers
        ' the probe wins. Each port that fails is closed before the next is tried.
        Dim nl(0) As Byte, IsownPort As String, myPorts() As String
        Dim IsConnect As Boolean
        myPorts = SerialPort.GetPortNames()
        For Each IsownPort In myPorts
            IsConnect = ConnectDivce(SerialPort1, IsownPort)
            If IsConnect = True Then
                nl(0) = &HED
                SerialPort1.Write(nl, 0, 1)
                SerialPort1.DiscardInBuffer()
                SerialPort1.Close()
                ' Mid(..., 4) drops the first three characters, so "COM12" is saved as "12".
                ConnDB.WriteConfigInfo("system", "USBPort", Mid(IsownPort, 4), "myconfig.xml")
                Return IsownPort
            Else
                SerialPort1.Close()
            End If
        Next
        Return ""
    End Function

    Public Function OpenPort(ByVal SerialPort1 As SerialPort, ByVal port As String) As Boolean
        ' Any exception, such as a busy or missing port, is turned into False instead of being
        ' raised to the caller.
        Try
            SerialPort1.BaudRate = 9600
            SerialPort1.PortName = port
            SerialPort1.DataBits = 8
            SerialPort1.StopBits = StopBits.One
            SerialPort1.Parity = Parity.None
            SerialPort1.Open()
            Return SerialPort1.IsOpen
        Catch ex As Exception
            Return False
        End Try
    End Function
    '检验通讯
    Public Function ConnectDivce(ByVal SerialPort1 As SerialPort, ByVal port As String) As Boolean '初始设卡器
        ' On success the port is left open for the caller, who must send its command and close the
        ' port itself; every failure path closes it here.
        Dim nLength As Integer
        Dim BInByte() As Byte
        ReDim sEnd(0)
        Try
            If OpenPort(SerialPort1, port) = False Then Return False
            ' A zero byte, a 20 ms wait and a discard clear out any stale reply before the probe
            ' byte &H12 is sent.
            sEnd(0) = 0
            SerialPort1.Write(sEnd, 0, 1)
            TimeDelay(20)
            SerialPort1.DiscardInBuffer()
            sEnd(0) = &H12
            SerialPort1.Write(sEnd, 0, 1)
            ' After 250 ms, fewer than 8 waiting bytes count as no device.
            TimeDelay(250)
            nLength = SerialPort1.BytesToRead
            If nLength < 8 Then
                sEnd(0) = &HED
                SerialPort1.Write(sEnd, 0, 1)
                SerialPort1.DiscardInBuffer()
                SerialPort1.Close()
                Return False
            End If
            ReDim BInByte(nLength - 1)
            ' Reads exactly the bytes that have arrived. VerC1 ignores byte 0 and also sets
            ' divceVersion as a side effect.
            SerialPort1.Read(BInByte, 0, nLength)
            SerialPort1.DiscardInBuffer()
            Dim BStr As String = VerC1(BInByte)
            If BStr = "668899" Or BStr = "668898" Then
                Return True
            Else
                sEnd(0) = &HED
                SerialPort1.Write(sEnd, 0, 1)
                SerialPort1.DiscardInBuffer()
                SerialPort1.Close()
                Return False
            End If
        Catch ex As Exception
            SerialPort1.Close()
            Return False
        End Try
    End Function
    Public Function downLogFromDevice(ByVal SerialPort1 As SerialPort, ByVal usbport As String) As Boolean
        ' Sequence: probe, then &H18 for the record count, &H14 for the machine number, then &H20
        ' repeated to fetch one record per reply until a terminator arrives.
        Dim nl(0) As Byte, l As Integer, bInByte() As Byte, loghd As Integer, logha As String, vrecord As Long
        logha = ""
        cslng = 0
        Dim IsConnect As Boolean = ConnectDivce(SerialPort1, usbport)
        If IsConnect = False Then
            MessageBox.Show("通讯失败", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        DFlag = 0 : vrecord = 0 : DeviceRecort = ""
        nl(0) = &H18 '24
        SerialPort1.Write(nl, 0, 1)
        TimeDelay(150)
        l = SerialPort1.BytesToRead
        If l < 6 Then
            MessageBox.Show("通讯中断", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            Return False
        End If
        ReDim bInByte(l - 1)
        SerialPort1.Read(bInByte, 0, l)
        ' Bar1 skips byte 0, so hex characters 7 to 10 are bytes 4 and 5 read as a big-endian
        ' number. For example, 0x01 and 0x2C give "012C", which is 300.
        loghd = CLng("&H" & Mid(Bar1(bInByte), 7, 4))
        nl(0) = &H14
        SerialPort1.Write(nl, 0, 1)
        TimeDelay(150)
        l = SerialPort1.BytesToRead
        ' A short reply only shows a message; the download goes on with an empty machine number.
        If l < 5 Then
            MessageBox.Show("获取失败", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else

            ReDim bInByte(l - 1)
            SerialPort1.Read(bInByte, 0, l)
            ' Takes the low hex digit of each of bytes 5 to 8. For example, 0x01 0x02 0x03 0x04
            ' gives "1234".
            logha = Mid(Bar1(bInByte), 10, 1) & Mid(Bar1(bInByte), 12, 1) & Mid(Bar1(bInByte), 14, 1) & Mid(Bar1(bInByte), 16, 1)
        End If
        SerialPort1.DiscardInBuffer()
        JLm(0) = loghd '读数
        JLm(1) = logha '方案
        ' Records start at index 4, which leaves JLm(2) and JLm(3) as they were.
        vrecord = 4
        DeviceRecort = loghd & vbCrLf & logha & vbCrLf
        Do
            nl(0) = &H20
            SerialPort1.Write(nl, 0, 1)
            ' Each &H20 fetches one reply after 35 ms. A reply shorter than 2 bytes aborts the
            ' download: JLm is left partly filled and DFlag stays 0.
            TimeDelay(35)
            l = SerialPort1.BytesToRead
            If l < 2 Then
                MessageBox.Show("通讯中断", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
                SerialPort1.DiscardInBuffer()
                SerialPort1.Close()
                Return False
            End If
            ReDim bInByte(l - 1)
            SerialPort1.Read(bInByte, 0, l)
            ' A reply is stored only when byte 2 is 0x55; any other reply is discarded but still
            ' checked against the end condition below.
            If (Mid(Bar1(bInByte), 3, 2) = "55") Then
                JLm(vrecord) = Rec1(bInByte)
                vrecord = vrecord + 1
                cslng = cslng + 1
                DeviceRecort = DeviceRecort & Rec1(bInByte) & vbCrLf

            End If
            SerialPort1.DiscardInBuffer()
        Loop While Not (Bar1(bInByte) = "3D" Or Mid(Bar1(bInByte), 3, 2) = "FF")
        ' For example, after 10 kept records vrecord is 14, so DFlag is 14.
        DFlag = vrecord
        nl(0) = &HED
        SerialPort1.Write(nl, 0, 1)
        SerialPort1.DiscardInBuffer()
        SerialPort1.Close()
        Return True

    End Function

    Public Function GetLogNum(ByVal SerialPort1 As SerialPort, ByVal usbport As String) As String '获取记录数
        ' Reads the same count field as downLogFromDevice but returns it as decimal text. It
        ' returns "" when the probe fails or the reply has fewer than 6 bytes.
        Dim l As Integer, bInByte() As Byte
        ReDim sEnd(0)
        Dim IsConnect As Boolean = ConnectDivce(SerialPort1, usbport)
        If IsConnect = False Then Return ""
        sEnd(0) = &H18
        SerialPort1.Write(sEnd, 0, 1)
        Threading.Thread.Sleep(150)
        l = SerialPort1.BytesToRead
        If l < 6 Then
            MsgBox("通信中断", MsgBoxStyle.OkOnly, "提示")
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            Return ""
        End If
        ReDim bInByte(l - 1)
        SerialPort1.Read(bInByte, 0, l)
        sEnd(0) = &HED
        SerialPort1.Write(sEnd, 0, 1)
        SerialPort1.DiscardInBuffer()
        SerialPort1.Close()
        Return CStr(CLng("&H" & Mid(Bar1(bInByte), 7, 4)))
    End Function
    Public Function GetMachNum(ByVal SerialPort1 As SerialPort, ByVal usbport As String) As String '获取设卡器自编
        ' Returns "" when the probe fails or an exception occurs. On a short reply it shows a
        ' message and returns "", but the port is still closed normally.
        Dim nl(0) As Byte, l As Integer, bInByte() As Byte, logha As String
        logha = ""
        Try
            Dim IsConnect As Boolean = ConnectDivce(SerialPort1, usbport)
            If IsConnect = False Then Return ""
            nl(0) = &H14
            SerialPort1.Write(nl, 0, 1)
            Threading.Thread.Sleep(150)
            l = SerialPort1.BytesToRead
            If l < 5 Then
                MsgBox("获取失败", MsgBoxStyle.OkOnly, "提示")
            Else

                ReDim bInByte(l - 1)
                SerialPort1.Read(bInByte, 0, l)
                ' When bytes 2 and 3 are 0x11 0x22, the number is the full hex of bytes 5 to 8.
                ' Otherwise only their low digits are used, as in downLogFromDevice.
                If Mid(Bar1(bInByte), 3, 4) = "1122" Then
                    logha = Mid(Bar1(bInByte), 9, 8)
                Else
                    logha = Mid(Bar1(bInByte), 10, 1) & Mid(Bar1(bInByte), 12, 1) & Mid(Bar1(bInByte), 14, 1) & Mid(Bar1(bInByte), 16, 1)
                End If
            End If
            nl(0) = &HED
            SerialPort1.Write(nl, 0, 1)
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            Return logha
        Catch ex As Exception
            MessageBox.Show(Err.Description)
            SerialPort1.Close()
            Return ""
        End Try
    End Function
    Public Function Dellog(ByVal SerialPort1 As SerialPort, ByVal port As String) As Boolean
        ' On Error sends any runtime error to L0, which closes the port and returns False.
        ReDim sEnd(0)
        On Error GoTo L0

        If ConnectDivce(SerialPort1, port) = False Then
            Return False
        End If
        SerialPort1.DiscardInBuffer()
        sEnd(0) = &H26 '38
        SerialPort1.Write(sEnd, 0, 1)
        ' The wait after command &H26 depends on the version: 600 ms or 3800 ms. With any other
        ' version there is no wait, and the reply is read at once.
        If divceVersion = "668899" Then
            Threading.Thread.Sleep(600)
        ElseIf divceVersion = "668898" Then
            Threading.Thread.Sleep(3800)
        End If
        Dim l As Integer = SerialPort1.BytesToRead
        ' Success requires exactly two bytes whose second byte is 0x3C; any other length or value
        ' gives False.
        If l = 2 Then
            Dim bInByte(l - 1) As Byte
            SerialPort1.Read(bInByte, 0, l)
            If Bar1(bInByte) = "3C" Then
                Dellog = True
            Else
                Dellog = False
            End If
        Else
            Dellog = False
        End If
        sEnd(0) = &HED
        SerialPort1.Write(sEnd, 0, 1)
        SerialPort1.DiscardInBuffer()
        SerialPort1.Close()
        ' Exit Function keeps the normal path out of L0 and returns the value already assigned to
        ' Dellog.
        Exit Function
L0:
        SerialPort1.Close()
        Return False
    End Function
    '解忙
    Public Function SetAlerts(ByVal SerialPort1 As SerialPort, ByVal port As String) As Boolean   '取消设卡器蜂鸣
        ' Sends the three bytes 3B C3 50; the fourth element of bl1 is never written. Success
        ' means exactly 4 reply bytes arrived within 550 ms, and their content is not checked.
        Dim bl1() As Byte
        ReDim sEnd(0) : ReDim bl1(3)
        Try
            If ConnectDivce(SerialPort1, port) = False Then Return False
            bl1(0) = &H3B
            bl1(1) = &HC3
            bl1(2) = &H50
            SerialPort1.Write(bl1, 0, 3)
            TimeDelay(550)
            Dim BLength As Integer, bInByte() As Byte, rst As Boolean
            BLength = SerialPort1.BytesToRead
            If BLength = 4 Then
                ReDim bInByte(BLength - 1)
                SerialPort1.Read(bInByte, 0, BLength)
                rst = True
            Else
                rst = False
            End If
            SerialPort1.DiscardInBuffer()
            sEnd(0) = &HED
            SerialPort1.Write(sEnd, 0, 1)
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            Return rst
        Catch ex As Exception
            SerialPort1.Close()
            Return False
        End Try
    End Function
    '校时
    Public Function setTime(ByVal SerialPort1 As SerialPort, ByVal usbport As String) As Boolean
        ' Each time field is packed as two decimal digits in one byte: the tens go in the high
        ' nibble. For example, minute 47 gives 4*16+7-... = 71, which is &H47.
        Dim outTime(7) As Byte
        ReDim sEnd(0)
        On Error GoTo L0
        If ConnectDivce(SerialPort1, usbport) = False Then
            Return False
        End If
        ' Version "668899" takes one 7-byte frame headed by &H2D. Version "668898" takes two
        ' 5-byte frames headed by &H9D, date first, then time, 200 ms apart; the frames differ in
        ' their second byte.
        If divceVersion = "668899" Then
            outTime(0) = &H2D
            Dim i1 As Long
            i1 = Val(Mid(Str(Year(Now)), 5, 2)) \ 10
            outTime(1) = i1 * 16 + Val(Mid(Str(Year(Now)), 4, 2)) - i1 * 10
            i1 = Month(Now) \ 10
            outTime(2) = i1 * 16 + Month(Now) - i1 * 10
            i1 = DateAndTime.Day(Now) \ 10
            outTime(3) = i1 * 16 + DateAndTime.Day(Now) - i1 * 10
            i1 = Hour(Now) \ 10
            outTime(4) = i1 * 16 + Hour(Now) - i1 * 10
            i1 = Minute(Now) \ 10
            outTime(5) = i1 * 16 + Minute(Now) - i1 * 10
            i1 = Second(Now) \ 10
            outTime(6) = i1 * 16 + Second(Now) - i1 * 10
            ' No reply is read. With an unknown version nothing is written, yet the method still
            ' returns True.
            SerialPort1.Write(outTime, 0, 7)
            Threading.Thread.Sleep(200)

        ElseIf divceVersion = "668898" Then
            Dim l As Long
            outTime(0) = &H9D
            outTime(1) = &H5
            l = Val(Mid(Str(Year(Now)), 5, 2)) \ 10
            outTime(2) = l * 16 + Val(Mid(Str(Year(Now)), 4, 2)) - l * 10
            l = Month(Now) \ 10
            outTime(3) = l * 16 + Month(Now) - l * 10
            l = DateAndTime.Day(Now) \ 10
            outTime(4) = l * 16 + DateAndTime.Day(Now) - l * 10
            SerialPort1.Write(outTime, 0, 5)
            Threading.Thread.Sleep(200)
            ' ReDim clears the buffer, so no date bytes leak into the time frame.
            ReDim outTime(7)
            outTime(0) = &H9D
            outTime(1) = 0
            l = Hour(Now) \ 10
            outTime(2) = l * 16 + Hour(Now) - l * 10
            l = Minute(Now) \ 10
            outTime(3) = l * 16 + Minute(Now) - l * 10
            l = Second(Now) \ 10
            outTime(4) = l * 16 + Second(Now) - l * 10
            SerialPort1.Write(outTime, 0, 5)
            Threading.Thread.Sleep(200)
        End If
        sEnd(0) = &HED
        SerialPort1.Write(sEnd, 0, 1)
        SerialPort1.DiscardInBuffer()
        SerialPort1.Close()
        ' Returning here keeps the success path out of L0.
        Return True
L0:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error")
        SerialPort1.Close()
        Return False
    End Function
    Public Function setTime_9(ByVal SerialPort1 As SerialPort, ByVal usbport As String) As Boolean
        ' Same as setTime, except that the "668899" frame always carries 9 as its seconds byte.
        ' The "668898" branch still sends the current second.
        Dim outTime(7) As Byte
        ReDim sEnd(0)
        On Error GoTo L0
        If ConnectDivce(SerialPort1, usbport) = False Then
            Return False
        End If
        If divceVersion = "668899" Then
            outTime(0) = &H2D
            Dim i1 As Long
            i1 = Val(Mid(Str(Year(Now)), 5, 2)) \ 10
            outTime(1) = i1 * 16 + Val(Mid(Str(Year(Now)), 4, 2)) - i1 * 10
            i1 = Month(Now) \ 10
            outTime(2) = i1 * 16 + Month(Now) - i1 * 10
            i1 = DateAndTime.Day(Now) \ 10
            outTime(3) = i1 * 16 + DateAndTime.Day(Now) - i1 * 10
            i1 = Hour(Now) \ 10
            outTime(4) = i1 * 16 + Hour(Now) - i1 * 10
            i1 = Minute(Now) \ 10
            outTime(5) = i1 * 16 + Minute(Now) - i1 * 10
            i1 = 0 \ 10 '默认写9秒
            outTime(6) = i1 * 16 + 9 - i1 * 10
            SerialPort1.Write(outTime, 0, 7)

            Threading.Thread.Sleep(200)

        ElseIf divceVersion = "668898" Then
            Dim l As Long
            outTime(0) = &H9D
            outTime(1) = &H5
            l = Val(Mid(Str(Year(Now)), 5, 2)) \ 10
            outTime(2) = l * 16 + Val(Mid(Str(Year(Now)), 4, 2)) - l * 10
            l = Month(Now) \ 10
            outTime(3) = l * 16 + Month(Now) - l * 10
            l = DateAndTime.Day(Now) \ 10
            outTime(4) = l * 16 + DateAndTime.Day(Now) - l * 10
            SerialPort1.Write(outTime, 0, 5)
            Threading.Thread.Sleep(200)
            ReDim outTime(7)
            outTime(0) = &H9D
            outTime(1) = 0
            l = Hour(Now) \ 10
            outTime(2) = l * 16 + Hour(Now) - l * 10
            l = Minute(Now) \ 10
            outTime(3) = l * 16 + Minute(Now) - l * 10
            l = Second(Now) \ 10
            outTime(4) = l * 16 + Second(Now) - l * 10
            SerialPort1.Write(outTime, 0, 5)
            Threading.Thread.Sleep(200)
        End If
        sEnd(0) = &HED
        SerialPort1.Write(sEnd, 0, 1)
        SerialPort1.DiscardInBuffer()
        SerialPort1.Close()
        Return True
L0:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error")
        SerialPort1.Close()
        Return False
    End Function
    Public Function SetDevicenum(ByVal SerialPort1 As SerialPort, ByVal usbport As String, ByVal Devicenum As String) As Boolean '设置设卡器编号
        ' Builds an 11-byte frame: &H37, then the digits, with bl(8) to bl(10) always zero. A
        ' character that is not a digit becomes 0 through Val.
        Dim bl() As Byte
        Try
            ReDim sEnd(0)
            ReDim bl(10)

            ' An empty number or one longer than four digits is not sent.
            If Len(Devicenum) < 1 Or Len(Devicenum) > 4 Then Return False
            If ConnectDivce(SerialPort1, usbport) = False Then
                Return False
            End If
            bl(0) = &H37
            ' Digits are right-aligned to end at bl(7), each as its value 0-9, so "123" fills
            ' bl(5..7) with 1,2,3.
            Select Case (Len(Devicenum) - 1)
                Case 0
                    bl(1) = 0
                    bl(2) = 0
                    bl(3) = 0
                    bl(4) = 0
                    bl(5) = 0
                    bl(6) = 0
                    bl(7) = Val(Devicenum)
                    bl(8) = 0
                    bl(9) = 0
                    bl(10) = 0
                Case 1
                    bl(1) = 0
                    bl(2) = 0
                    bl(3) = 0
                    bl(4) = 0
                    bl(5) = 0
                    bl(6) = Val(Mid(Devicenum, 1, 1))
                    bl(7) = Val(Mid(Devicenum, 2, 1))
                    bl(8) = 0
                    bl(9) = 0
                    bl(10) = 0
                Case 2
                    bl(1) = 0
                    bl(2) = 0
                    bl(3) = 0
                    bl(4) = 0
                    bl(5) = Val(Mid(Devicenum, 1, 1))
                    bl(6) = Val(Mid(Devicenum, 2, 1))
                    bl(7) = Val(Mid(Devicenum, 3, 1))
                    bl(8) = 0
                    bl(9) = 0
                    bl(10) = 0
                Case 3
                    bl(1) = 0
                    bl(2) = 0
                    bl(3) = 0
                    bl(4) = Val(Mid(Devicenum, 1, 1))
                    bl(5) = Val(Mid(Devicenum, 2, 1))
                    bl(6) = Val(Mid(Devicenum, 3, 1))
                    bl(7) = Val(Mid(Devicenum, 4, 1))
                    bl(8) = 0
                    bl(9) = 0
                    bl(10) = 0
            End Select
            SerialPort1.Write(bl, 0, 11)
            ' The device's reply is thrown away after 600 ms, so True means only that the frame
            ' was written.
            Threading.Thread.Sleep(600)
            SerialPort1.DiscardInBuffer()
            sEnd(0) = &HED
            SerialPort1.Write(sEnd, 0, 1)
            Threading.Thread.Sleep(100)
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            Return True
        Catch ex As Exception
            MsgBox(Err.Description)
            SerialPort1.Close()
            Return False
        End Try
    End Function
    Public Function gettimeS(ByVal SerialPort1 As SerialPort, ByVal usbport As String, ByRef DeviceTime As String) As Boolean
        ' Command &H19, then a 500 ms wait. DeviceTime is set only when at least 6 bytes arrive;
        ' on a short reply divtime stays empty and DeviceTime is left unchanged.
        Dim BLength As Integer, bInByte() As Byte, dd, mm, yy, hh, nn, ss, divtime As String : divtime = ""
        ReDim sEnd(0)
        Try
            Dim IsConnect As Boolean = ConnectDivce(SerialPort1, usbport)
            If IsConnect = False Then Return False
            sEnd(0) = &H19
            SerialPort1.Write(sEnd, 0, 1)
            Threading.Thread.Sleep(500)
            BLength = SerialPort1.BytesToRead
            If BLength < 6 Then
            Else
                ReDim bInByte(BLength - 1)
                SerialPort1.Read(bInByte, 0, BLength)

                ' The year is byte 2 parsed as a hex number and printed in decimal, so 0x18 gives
                ' "2024". The other fields copy the hex digits as they are, so 0x09 gives "09".
                yy = CLng("&H" & Mid(Bar1(bInByte), 3, 2))
                mm = Mid(Bar1(bInByte), 5, 2)
                dd = Mid(Bar1(bInByte), 7, 2)
                hh = Mid(Bar1(bInByte), 9, 2)
                nn = Mid(Bar1(bInByte), 11, 2)
                ss = Mid(Bar1(bInByte), 13, 2)
                divtime = "20" & yy & "-" & mm & "-" & dd & " " & hh & ":" & nn & ":" & ss
                DeviceTime = divtime
            End If
            sEnd(0) = &HED
            SerialPort1.Write(sEnd, 0, 1)
            SerialPort1.DiscardInBuffer()
            SerialPort1.Close()
            ' The result is whether the device clock is within 120 seconds of the PC clock, in
            ' either direction.
            Return TimeDiff(divtime, Now)
        Catch ex As Exception
            SerialPort1.Close()
            Return False
        End Try
    End Function
    Public Function TimeDiff(ByVal sBegin, ByVal sEnd) As Boolean
        ' DateDiff counts seconds from sBegin to sEnd, and a negative result means sBegin is
        ' later. For example, a device at 10:00:00 and Now at 10:01:30 gives 90, so True; Now at
        ' 10:03:00 gives 180, so False.
        Dim pResult As Long
        On Error GoTo L0
        pResult = DateDiff("s", sBegin, sEnd)
        ' The Long is turned into text so its sign can be tested, and Mid(pResult, 2) drops the
        ' minus sign to give the size.
        If Left(pResult, 1) = "-" Then '这里代表时间在目的服务器时间的前面。
            TimeDiff = True
            If Mid(pResult, 2) > 120 Then
                TimeDiff = False
            End If
        Else       '这里代表时间在目的服务器时间的后面
            TimeDiff = True
            If pResult > 120 Then
                TimeDiff = False
            End If
        End If
        Exit Function
L0:
        ' Any error in DateDiff, such as a value that is not a date, makes the result False.
        If Err.Number <> 0 Then
            TimeDiff = False
            Exit Function
        End If
    End Function
    Public Function Bar1(ByVal InByte() As Byte) As String
        ' Writes bytes from index 1 onward as two-digit uppercase hex and always skips byte 0. For
        ' example, {&HAA, &H05, &H3C} gives "053C", and a one-byte array gives "".
        Dim dHex As String = "", nByte As Long
        For nByte = 1 To UBound(InByte)
            If Len(Trim(Hex(InByte(nByte)))) = 2 Then
                dHex = dHex & Hex(InByte(nByte))
            ElseIf Len(Trim(Hex(InByte(nByte)))) = 0 Then
                dHex = dHex & "00"
            ElseIf Len(Trim(Hex(InByte(nByte)))) = 1 Then
                dHex = dHex & "0" & Hex(InByte(nByte))
            End If
        Next
        Return dHex
    End Function
    '数据位置转化成字符进制进行解析
    Public Function VerC1(ByVal InByte() As Byte) As String
        ' Joins the decimal values of bytes from index 1 with no padding, then takes six
        ' characters from position 3. For example, bytes 12, 66, 88, 99 give "12668899", which
        ' yields "668899".
        Dim dHex As String = "", nByte As Long
        For nByte = 1 To UBound(InByte)
            dHex = dHex + Trim(InByte(nByte))
        Next
        Dim vv As String = Mid(dHex, 3, 6)
        divceVersion = vv
        Return vv
    End Function
    '数据位置转化成字符进制进行解析
    Public Function Rec1(ByVal InByte() As Byte) As String
        ' Hex-encodes the bytes the same way Bar1 does, then reads month, day, hour, minute and
        ' second from bytes 3 to 7.
        Dim dHex As String = "", nByte As Long
        For nByte = 1 To UBound(InByte)
            If Len(Trim(Hex(InByte(nByte)))) = 2 Then
                dHex = dHex & Hex(InByte(nByte))
            ElseIf Len(Trim(Hex(InByte(nByte)))) = 0 Then
                dHex = dHex & "00"
            ElseIf Len(Trim(Hex(InByte(nByte)))) = 1 Then
                dHex = dHex & "0" & Hex(InByte(nByte))
            End If
        Next
        Dim ymx As String = Mid(dHex, 5, 2)

        Dim yy As String
        ' Records hold no year. A month later than the current one is taken as last year, so in
        ' January a record for month 12 gets the previous year.
        If CInt(Trim(Str(ymx))) > Month(Now) Then
            yy = Year(Now) - 1
        Else
            yy = Year(Now)
        End If

        ' The seconds are followed directly by "000", then bytes 8 to 11 in reverse order, then
        ' "0". For example, "2024-03-15 08:30:45000", then 0x01 0x02 0x03 0x04 as "04030201", then
        ' "0".
        Rec1 = Trim(Str(yy)) & "-" & ymx & "-" & Mid(dHex, 7, 2) & " " & Mid(dHex, 9, 2) & ":" & Trim(Mid(dHex, 11, 2)) & ":" & Trim(Mid(dHex, 13, 2)) & "000" & Mid(dHex, 21, 2) & Mid(dHex, 19, 2) & Mid(dHex, 17, 2) & Mid(dHex, 15, 2) & "0"

    End Function
End Module
