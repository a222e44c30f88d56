' Stand-in for the patrol device (see README): answers on standard input and output the serial
' protocol that DownloadData speaks, from a state file given as the first argument:
'   line 1 the version (668899 or 668898), line 2 the device number, line 3 the clock's offset
'   from this machine's clock in seconds, then one record a line: MMddHHmmss and the card number
'   in eight hex digits.
' socat links a pseudo-terminal as COM<n> to this program. Every change is saved to the file.
' A command's hex code (such as 18) in the environment variable DEVICE_SHORT_REPLY makes this device
' answer that command with its first three bytes only.
Module Device

    Private StateFile As String
    Private Version As String, Number As String, ClockOffset As Double
    Private ReadOnly Records As New List(Of String)
    Private NextRecord As Integer
    Private ReadOnly Input As IO.Stream = Console.OpenStandardInput()
    Private ReadOnly Output As IO.Stream = Console.OpenStandardOutput()
    Private ReadOnly ShortReply As String = Environment.GetEnvironmentVariable("DEVICE_SHORT_REPLY")

    Sub Main(ByVal args() As String)
        StateFile = args(0)
        Dim lines() As String = IO.File.ReadAllLines(StateFile)
        Version = lines(0) : Number = lines(1) : ClockOffset = Val(lines(2))
        Records.AddRange(lines.Skip(3).Where(Function(l) l.Trim <> ""))
        Do
            Dim command As Integer = Input.ReadByte()
            Select Case command
                Case -1
                    Exit Do
                Case &H12 ' handshake: the version's digit pairs follow "1" and "0" in decimal
                    NextRecord = 0
                    Reply(&H12, 1, 0, CByte(Mid(Version, 1, 2)), CByte(Mid(Version, 3, 2)), CByte(Mid(Version, 5, 2)), 0, 0)
                Case &H18 ' record count, big-endian in bytes 4 and 5
                    Reply(&H18, 0, 0, 0, Records.Count \ 256, Records.Count Mod 256)
                Case &H14 ' device number: four digits as low nibbles, or eight hex digits after &H11 &H22
                    If Len(Number) <= 4 Then
                        Dim digits As String = Right("0000" & Number, 4)
                        Reply(&H14, 0, 0, 0, 0, Val(digits(0)), Val(digits(1)), Val(digits(2)), Val(digits(3)))
                    Else
                        Dim hexDigits As String = Right("00000000" & Number, 8)
                        Reply(&H14, 0, &H11, &H22, 0, HexByte(hexDigits, 0), HexByte(hexDigits, 2), HexByte(hexDigits, 4), HexByte(hexDigits, 6))
                    End If
                Case &H20 ' next record marked &H55, then the two-byte end &H3D
                    If NextRecord < Records.Count Then
                        Dim r As String = Records(NextRecord)
                        Dim card As String = Mid(r, 12, 8)
                        NextRecord += 1
                        Reply(&H20, 0, &H55, HexByte(r, 0), HexByte(r, 2), HexByte(r, 4), HexByte(r, 6), HexByte(r, 8), _
                              HexByte(card, 6), HexByte(card, 4), HexByte(card, 2), HexByte(card, 0))
                    Else
                        Reply(&H20, &H3D)
                    End If
                Case &H26 ' clear records
                    Records.Clear()
                    Save()
                    Reply(&H26, &H3C)
                Case &H3B ' alarm off: &H3B &HC3 &H50
                    If Read(2).SequenceEqual(New Byte() {&HC3, &H50}) Then Reply(&H3B, &HC3, &H50, 0)
                Case &H2D ' set clock: binary year, then BCD month, day, hour, minute, second
                    Dim t() As Byte = Read(6)
                    SetClock(New Date(2000 + t(0), Bcd(t(1)), Bcd(t(2)), Bcd(t(3)), Bcd(t(4)), Bcd(t(5))))
                Case &H9D ' set clock in two frames: &H5 and the date, or 0 and the time
                    Dim t() As Byte = Read(4)
                    Dim clock As Date = DeviceClock()
                    If t(0) = &H5 Then
                        SetClock(New Date(2000 + t(1), Bcd(t(2)), Bcd(t(3))) + clock.TimeOfDay)
                    Else
                        SetClock(clock.Date + New TimeSpan(Bcd(t(1)), Bcd(t(2)), Bcd(t(3))))
                    End If
                Case &H19 ' read clock: binary year, then BCD month, day, hour, minute, second
                    Dim clock As Date = DeviceClock()
                    Reply(&H19, 0, clock.Year - 2000, ToBcd(clock.Month), ToBcd(clock.Day), ToBcd(clock.Hour), ToBcd(clock.Minute), ToBcd(clock.Second))
                Case &H37 ' set device number: digits in bytes 4 to 7
                    Dim d() As Byte = Read(10)
                    Number = String.Concat(d.Skip(3).Take(4))
                    Save()
                Case &HED ' end of session
                    NextRecord = 0
            End Select
        Loop
    End Sub

    Private Sub Reply(ByVal ParamArray values() As Integer)
        Dim bytes() As Byte = values.Select(Function(v) CByte(v)).ToArray()
        If Hex(values(0)) = ShortReply Then bytes = bytes.Take(3).ToArray()
        Output.Write(bytes, 0, bytes.Length)
        Output.Flush()
    End Sub

    Private Function Read(ByVal count As Integer) As Byte()
        Dim bytes(count - 1) As Byte
        For i As Integer = 0 To count - 1
            bytes(i) = CByte(Input.ReadByte())
        Next
        Return bytes
    End Function

    Private Function HexByte(ByVal text As String, ByVal index As Integer) As Byte
        Return CByte("&H" & text.Substring(index, 2))
    End Function

    Private Function Bcd(ByVal value As Byte) As Integer
        Return (value \ 16) * 10 + value Mod 16
    End Function

    Private Function ToBcd(ByVal value As Integer) As Integer
        Return (value \ 10) * 16 + value Mod 10
    End Function

    Private Function DeviceClock() As Date
        Return Now.AddSeconds(ClockOffset)
    End Function

    Private Sub SetClock(ByVal clock As Date)
        ClockOffset = (clock - Now).TotalSeconds
        Save()
    End Sub

    Private Sub Save()
        IO.File.WriteAllLines(StateFile, New String() {Version, Number, CStr(ClockOffset)}.Concat(Records))
    End Sub
End Module
