Imports VelbeRel

''' <summary>Against the GSM modem stand-in that the test command starts on the pty COM5 names.</summary>
Public Class SMSTests

    Private Shared Function Connected() As SMSClass
        ' The port number picks the device through an environment variable named COMn, the same
        ' one ConnectWithoutDeviceFails sets for port 9.
        Dim sms As New SMSClass With {.Port = 5}
        Assert.True(sms.Connect())
        Return sms
    End Function

    <Fact>
    Public Sub ConnectReadsCentreNumberAndDeviceQueries()
        Dim sms As SMSClass = Connected()
        Try
            Assert.Equal("919845086006", sms.SMSCentreNumber())
            ' DeviceType keeps the trailing CR LF of the reply, while the other queries return
            ' bare text.
            Assert.Equal("SIM900 R11.0" & vbCrLf, sms.DeviceType())
            Assert.Equal("SIMCOM_Ltd", sms.Manufacturer())
            Assert.Equal("AIRTEL", sms.ServiceProvider())
            Assert.Equal("100%", sms.BatteryLevel())
            Assert.Equal("21%", sms.SignalStrength())
        Finally
            ' Closing in Finally frees the port even when an assertion fails, so later tests can
            ' connect.
            Assert.True(sms.Close())
        End Try
    End Sub

    ' GSM 7-bit unpacking, the reverse of ConvToHex.
    Private Shared Function Unpack(ByVal hex As String, ByVal count As Integer) As String
        ' Each byte is added above the bits still held, and every seven bits make one character;
        ' count stops trailing pad bits from becoming an extra character. For "E834" and 2, E8
        ' gives 0x68, h, with one bit left, then 34 shifted up one and joined with that bit gives
        ' 0x69, i.
        Dim bits As Long = 0, held As Integer = 0, text As String = ""
        For i As Integer = 0 To hex.Length - 2 Step 2
            bits = bits Or (CLng(Convert.ToInt32(hex.Substring(i, 2), 16)) << held)
            held += 8
            While held >= 7 And text.Length < count
                text &= ChrW(CInt(bits And &H7F))
                bits >>= 7
                held -= 7
            End While
        Next
        Return text
    End Function

    <Fact>
    Public Sub SendSMSPushesThePdu()
        Dim log As String = Environment.GetEnvironmentVariable("PDU_LOG")
        ' Lines already in the log are counted, so the check only looks at what this call appends.
        Dim before As Integer = If(IO.File.Exists(log), IO.File.ReadAllLines(log).Length, 0)
        ' This object is never connected first, so SendSMS must open the port on its own.
        Dim sms As New SMSClass With {.Port = 5}
        Const Text As String = "Payment received, thanks!"
        Assert.True(sms.SendSMS("919876543210", Text))
        Dim pdus() As String = IO.File.ReadAllLines(log)
        Assert.Equal(before + 1, pdus.Length)
        Dim pdu As String = pdus.Last()
        Dim packed As String = sms.ConvToHex(Text)
        ' Centre, SMS-SUBMIT, the 12-digit recipient as type 91, the validity period of four days,
        ' then the length and the packed text.
        Assert.Equal("0791" & "198954800660" & "31" & "00" & "0C" & "91" & "198967452301" & "00" & "00" & "AA" & "19" & packed, pdu)
        ' Unpacking the packed text gives back the original, which checks ConvToHex by round trip
        ' and not only against its own output.
        Assert.Equal(Text, Unpack(packed, Text.Length))
        ' An odd-length number: its length counts the digits, not the F that pads the swapped form.
        Assert.True(sms.SendSMS("09443012345", "Stock low: rice"))
        Assert.StartsWith("0791" & "198954800660" & "31" & "00" & "0B" & "81" & "9044032143F5" & "00", IO.File.ReadAllLines(log).Last())
        Assert.Equal("E834", sms.ConvToHex("hi"))
    End Sub

    <Fact>
    Public Sub ConnectWithoutDeviceFails()
        ' The port name is read from COM9, and pointing it at a missing device makes Connect
        ' return False rather than throw.
        Environment.SetEnvironmentVariable("COM9", "/nonexistent/tty")
        Assert.False(New SMSClass With {.Port = 9}.Connect())
    End Sub

    <Fact>
    Public Sub PduHelpersPadAndSwap()
        Dim sms As New SMSClass
        ' An odd digit count is padded with F, then digits are swapped in pairs: 123 becomes 123F,
        ' then 21F3.
        Assert.Equal("21F3", sms.revnum("123"))
        Assert.Equal("2143", sms.revnum("1234"))
        Assert.Equal("0A", sms.hex2(10))
        Assert.Equal("FF", sms.hex2(255))
        ' binary writes no leading zeros, so 65 gives seven digits. Hex1 reads a bit string back
        ' as two hex digits, 1010 being 10.
        Assert.Equal("1000001", sms.binary(65))
        Assert.Equal("0A", sms.Hex1("1010"))
        ' Each character becomes four hex digits: A gives 0041, while | gives 0001.
        Assert.Equal("00410001", sms.ConvToblinkhex("A|"))
        ' The parsers cut the answer out of a raw reply: after the echoed command and blank line
        ' up to OK, between the quotes, or the line after the echo without its CR LF.
        Assert.Equal("SIM900" & vbLf, sms.getDevType("ATI" & vbCr & vbCr & vbLf & "SIM900" & vbLf & "OK"))
        Assert.Equal("AIRTEL", sms.getProvider("+COPS: 0,0,""AIRTEL"""))
        Assert.Equal("SIMCOM", sms.getManufacturer("AT+CGMI" & vbCr & vbCr & vbLf & "SIMCOM" & vbCr & vbLf))
    End Sub
End Class
