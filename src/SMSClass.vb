''' <summary>
''' Talks to a GSM phone or modem on a serial port through MSComm AT commands, reading facts about
''' the device and sending text messages in PDU mode. Each query sends a plain AT, then polls the
''' port with DoEvents until "OK" arrives or 200000 passes go by, then sends its own command and
''' parses the reply gathered in the shared Buffer field. Connect must open the port before any
''' query works, and it caches the service centre number that SendSMS later puts in front of each
''' PDU. SendSMS builds the PDU with the hex helpers revnum, hex2 and ConvToHex (which uses binary
''' and Hex1), hands it to SMSPush, and then closes the port.
''' </summary>
Public Class SMSClass
    Private ComPort As New MSCommLib.MSComm
    Private WithEvents ComReceive As MSCommLib.MSComm
    ''' <summary>
    ''' COM port number that Connect assigns to CommPort; it is read only at connect time, so
    ''' changing Port while the port is open has no effect until the next Connect.
    ''' </summary>
    Dim PortNo As Integer = 1
    ''' <summary>
    ''' MSComm settings string of baud rate, parity, data bits and stop bits, applied by Connect.
    ''' </summary>
    Dim SMSSettings As String = "9600,n,8,1"
    Dim mOK As Object
    Dim mErr As Object
    Dim mResult As Object
    Dim doit As Boolean
    ''' <summary>
    ''' Filled by Connect from SMSCentreNumber and read by SendSMS; it stays empty until a Connect
    ''' opens the port.
    ''' </summary>
    Dim SMSCentreNumber_ As String
    Dim ConState As Boolean = False
    Dim tcount As Integer
    ''' <summary>
    ''' Reply text shared by the query methods; each one clears it before sending a command, so a
    ''' reply is parsed only from text that arrived after that command.
    ''' </summary>
    Dim Buffer As String
    ''' <summary>
    ''' Counts polling passes, not time, so how long a wait lasts depends on how fast the machine
    ''' runs the loop.
    ''' </summary>
    Dim WaitCnt As Integer

    Public Function DeviceType() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""
                DeviceType = ""
                WaitCnt = 0
                ' The plain AT checks that the device answers; its "OK" is thrown away when Buffer
                ' is cleared below, so the real command's reply is not mixed with it.
                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    ' Past the limit control jumps to out and the function returns the "" set
                    ' above, so a silent device gives an empty answer instead of a hang.
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")

                Buffer = ""
                DeviceType = ""
                WaitCnt = 0
                .Output = "ATI" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")
                ' The ATI reply is read only once "OK" has arrived, so getDevType sees the whole
                ' answer.
                DeviceType = getDevType(Buffer)
                Buffer = ""

            End If
        End With
out:
    End Function
    ''' <summary>
    ''' Returns "" if either wait times out; otherwise it returns the text that getManufacturer cuts
    ''' from the AT+CGMI reply.
    ''' </summary>
    Public Function Manufacturer() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""
                Manufacturer = ""
                WaitCnt = 0

                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")


                Buffer = ""
                WaitCnt = 0

                .Output = "AT+CGMI" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")
                ' getManufacturer skips a fixed ten characters at the start of Buffer, so any
                ' change in what comes before the name shifts the result.
                Manufacturer = getManufacturer(Buffer)
            End If
        End With
out:
    End Function
    ''' <summary>
    ''' AT+COPS? reports the registered network; the name is taken from between the reply's first
    ''' pair of double quotes.
    ''' </summary>
    Public Function ServiceProvider() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""
                ServiceProvider = ""
                WaitCnt = 0
                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")


                Buffer = ""
                WaitCnt = 0

                .Output = "AT+COPS?" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")
                ServiceProvider = getProvider(Buffer)
            End If
        End With
out:

    End Function
    ''' <summary>
    ''' Starts as "NA" so that a timeout on either command leaves "NA" rather than a number.
    ''' </summary>
    Public Function BatteryLevel() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""

                BatteryLevel = "NA"
                WaitCnt = 0
                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")


                Buffer = ""
                WaitCnt = 0

                .Output = "AT+CBC" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")

                ' Takes the number after the first comma, the charge level of "+CBC: <bcs>,<bcl>,..",
                ' and appends "%".
                BatteryLevel = Val(Mid(Buffer, InStr(Buffer, ",") + 1)) & "%"

            End If
        End With
out:
    End Function
    ''' <summary>
    ''' Called from Connect; its result must be the bare digits, because SendSMS swaps them with
    ''' revnum and prefixes a fixed length.
    ''' </summary>
    Public Function SMSCentreNumber() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""
                SMSCentreNumber = ""
                WaitCnt = 0
                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")


                Buffer = ""
                WaitCnt = 0
                .Output = "AT+CSCA?" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")
                ' Takes the 12 characters just before the last double quote; for a reply like
                ' +CSCA: "+123456789012",145 that gives 123456789012 without the plus sign.
                SMSCentreNumber = Mid(Buffer, InStrRev(Buffer, """") - 12, 12)
            End If
        End With
out:
    End Function
    ''' <summary>
    ''' Returns "" on timeout; otherwise the first number after the colon in the AT+CSQ reply, with
    ''' "%" appended.
    ''' </summary>
    Public Function SignalStrength() As String
        With ComPort
            If .PortOpen = True Then
                Buffer = ""
                SignalStrength = ""
                WaitCnt = 0
                .Output = "AT" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")


                Buffer = ""
                WaitCnt = 0
                .Output = "AT+CSQ" + vbCrLf
                Do
                    WaitCnt = WaitCnt + 1
                    System.Windows.Forms.Application.DoEvents()
                    Buffer &= .Input
                    If WaitCnt > 200000 Then
                        GoTo out
                    Else
                    End If
                Loop Until InStr(Buffer, "OK")
                ' Takes the number after the colon, the first field (rssi) of "+CSQ: <rssi>,<ber>",
                ' and appends "%".
                SignalStrength = Val(Mid(Buffer, InStr(Buffer, ":") + 1)) & "%"
            End If
        End With
out:
    End Function
    Public Property Port() As Integer
        Get
            Port = PortNo
        End Get
        Set(ByVal Value As Integer)
            PortNo = Value
        End Set
    End Property
    Public Property Settings() As String
        Get
            Settings = SMSSettings
        End Get
        Set(ByVal Value As String)
            SMSSettings = Value
        End Set
    End Property
    ''' <summary>
    ''' Opens the port with the Port and Settings values and, on success, queries and stores the
    ''' service centre number; any exception is swallowed, so the result stays the False set first.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim e As [Exception]
        Try
            Connect = False
            ComPort.CommPort = PortNo
            ComPort.Settings = SMSSettings
            ComPort.PortOpen = True
            If ComPort.PortOpen = True Then
                Connect = True
                ' Runs a full AT+CSCA? exchange inside Connect, so every connect waits for the
                ' device before returning.
                SMSCentreNumber_ = SMSCentreNumber()
            Else
                Connect = False
            End If
        Catch e
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the port reports closed after the request.
    ''' </summary>
    Public Function Close() As Boolean
        ComPort.PortOpen = False
        If ComPort.PortOpen = False Then
            Close = True
        Else
            Close = False
        End If
    End Function
    ''' <summary>
    ''' Opens the port itself, sends one message and closes the port again; if the port fails to
    ''' open it does nothing and returns False.
    ''' </summary>
    Public Function SendSMS(ByVal RecipientNo As String, ByVal Message As String) As Boolean
        Connect()
        With ComPort
            If .PortOpen = True Then
                ' First octet 31 of an SMS-SUBMIT PDU, which includes the flag saying a relative
                ' validity period field follows.
                Dim TypeCode As String = "31"
                Dim RecTypeCode As String
                Dim TPDULength As Integer
                Dim DCScheme As String = "00"
                Dim TPLength As String
                Dim ValidityPeriod As String
                Dim pdu As String
                Dim SMSCpdu As String
                ' Numbers shorter than 12 characters get type-of-address 81, longer ones 91, the
                ' international-format code.
                If Len(RecipientNo) < 12 Then
                    RecTypeCode = "81"
                Else
                    RecTypeCode = "91"
                End If

                ' Swapped centre digits; with 12 stored digits this gives 12 hex characters, which
                ' the "0791" prefix below counts as 7 octets with the type byte.
                SMSCpdu = revnum(SMSCentreNumber_)
                ' Address length counts digits, so it is taken before revnum adds an F pad; a
                ' 10-digit number gives "0A".
                Dim RecLengthhex As String = hex2(Len(RecipientNo))
                ' The swapped number replaces the original, so RecipientNo holds semi-octets from
                ' here on.
                RecipientNo = revnum(RecipientNo)

                If DCScheme = "08" Then
                    TPLength = hex2(Len(Message) * 2)
                    Message = ConvToblinkhex(Message)
                Else
                    ' With 7-bit coding the user data length is the number of characters, not
                    ' packed octets: "hi" gives "02" though ConvToHex yields two octets E834.
                    TPLength = hex2(Len(Message))
                    Message = ConvToHex(Message)
                End If


                ' The relative validity period: AA keeps the message four days.
                ValidityPeriod = "AA"

                ' Fields in order: first octet, message reference 00, address length, address
                ' type, swapped address, protocol id 00, coding scheme, the validity period,
                ' the user data length and the user data.
                pdu = TypeCode & "00" & RecLengthhex & RecTypeCode & RecipientNo & "00" & DCScheme & ValidityPeriod & TPLength & Message
                ' AT+CMGS expects the TPDU length in octets without the centre part, so it counts
                ' hex characters of pdu before the prefix is added and halves them.
                TPDULength = Len(pdu) / 2

                ' 07 is the length of the centre address block and 91 its type, followed by the
                ' swapped centre digits and the TPDU.
                SMSCpdu = "0791" & SMSCpdu & pdu
                If SMSPush(TPDULength, SMSCpdu) = True Then
                    SendSMS = True
                Else
                    SendSMS = False
                End If
                ' The port is closed only on the branch where it opened, after both success and
                ' failure of SMSPush.
                Close()
            End If
        End With
    End Function
    ''' <summary>
    ''' Drops the first six characters of the reply and keeps text up to and including the first
    ''' line feed, or carriage return if no line feed is found; empty input gives "".
    ''' </summary>
    Public Function getDevType(ByVal s) As Object
        Dim i
        getDevType = ""
        If Len(s) > 0 Then
            getDevType = Mid(s, 7)
            i = InStr(getDevType, vbLf)
            If i = 0 Then i = InStr(getDevType, vbCr)
            If i > 0 Then
                getDevType = Mid(getDevType, 1, i)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the text between the first two double quotes; with no opening quote a is 0 and the
    ''' whole reply is scanned from its start.
    ''' </summary>
    Public Function getProvider(ByVal s) As Object
        Dim a, b
        getProvider = ""
        If Len(s) > 0 Then
            a = InStr(s, """")
            getProvider = Mid(s, a + 1)
            b = InStr(getProvider, """")
            If b > 0 Then
                getProvider = Mid(getProvider, 1, b - 1)
            End If

        End If
    End Function
    ''' <summary>
    ''' Drops the first ten characters and keeps text up to but not including the first carriage
    ''' return, or line feed if no carriage return is found.
    ''' </summary>
    Public Function getManufacturer(ByVal s) As Object
        Dim i
        getManufacturer = ""
        If Len(s) > 0 Then
            getManufacturer = Mid(s, 11)
            i = InStr(getManufacturer, vbCr)
            If i = 0 Then i = InStr(getManufacturer, vbLf)
            If i > 0 Then
                getManufacturer = Mid(getManufacturer, 1, i - 1)
            End If

        End If
    End Function
    ''' <summary>
    ''' Sends the PDU in four steps, each waiting for its own reply: AT, AT+CMGF=0 to select PDU
    ''' mode, AT+CMGS with the octet length until the "&gt;" prompt, then the PDU ended by Ctrl-Z
    ''' (Chr(26)) until "OK".
    ''' </summary>
    Public Function SMSPush(ByVal lnth As Object, ByVal msg As Object) As Boolean
        SMSPush = False

        tcount = tcount + 1
        Dim reply As String
        WaitCnt = 0
        ComPort.Output = "AT" + vbCrLf

        Do
            WaitCnt = WaitCnt + 1
            System.Windows.Forms.Application.DoEvents()
            reply &= ComPort.Input
            If WaitCnt > 200000 Then
                ' A timeout at any step jumps to out with False, leaving the device possibly still
                ' waiting for input.
                SMSPush = False
                GoTo out
            Else


            End If
        Loop Until InStr(reply, "OK")

        reply = ""
        WaitCnt = 0
        ComPort.Output = "AT+CMGF=0" + vbCrLf
        Do
            WaitCnt = WaitCnt + 1
            System.Windows.Forms.Application.DoEvents()
            reply &= ComPort.Input
            If WaitCnt > 200000 Then
                SMSPush = False
                GoTo out
            Else
            End If
        Loop Until InStr(reply, "OK")
        reply = ""
        WaitCnt = 0
        ComPort.Output = "AT+CMGS=" & lnth & vbCrLf
        Do
            WaitCnt = WaitCnt + 1
            System.Windows.Forms.Application.DoEvents()
            reply &= ComPort.Input
            If WaitCnt > 200000 Then
                SMSPush = False
                GoTo out
            Else
            End If
        Loop Until InStr(reply, ">")
        reply = ""
        WaitCnt = 0
        ComPort.Output = msg & Chr(26)
        Do
            WaitCnt = WaitCnt + 1
            System.Windows.Forms.Application.DoEvents()
            reply &= ComPort.Input
            If WaitCnt > 200000 Then
                SMSPush = False
                GoTo out
            Else
            End If
        Loop Until InStr(reply, "OK")
        SMSPush = True
        reply = ""
out:
    End Function
    ''' <summary>
    ''' Packs 7-bit characters into octets: each octet joins the low bits of the next character in
    ''' front of the bits left over from the current one, and every eighth character starts the
    ''' cycle again. For "hi" (1101000, 1101001) it yields 11101000 and 110100, which Hex1 turns
    ''' into "E834".
    ''' </summary>
    Public Function ConvToHex(ByVal Text As Object) As Object
        Dim TextLine1 As String
        ' The fixed bounds keep the packing to about 160 characters; longer text indexes past the
        ' arrays.
        Dim HexBuffer(160) As String
        Dim HexBuffer2(160) As String
        Dim bin As String
        Dim RevHexBuffer(140) As String
        Dim CharCount As Integer
        Dim i As Integer
        Dim cycle As Integer

        TextLine1 = Text
        CharCount = 8

        'Split Text to 160 Hex Characters
        For cycle = 1 To Len(TextLine1)
            If CharCount = 0 Then
                CharCount = 8
            End If
            bin = binary(Asc(Mid(TextLine1, cycle, 1)))
            ' For CharCount 8 down to 1, HexBuffer takes the last 8-CharCount bits and HexBuffer2
            ' the first CharCount-1 bits; at 8 the first part is empty and at 1 the second is.
            If CharCount <= 8 Then
                HexBuffer(cycle) = Mid(bin, CharCount, 7)
                HexBuffer2(cycle) = Mid(bin, 1, CharCount - 1)
                CharCount = CharCount - 1
            End If
            bin = ""
        Next
        i = 0
        ' Joins HexBuffer(cycle+1) with HexBuffer2(cycle); the last character's leftover bits form
        ' a final short octet, stored at i without incrementing, which is why the next loop runs
        ' to i inclusive.
        For cycle = 0 To Len(TextLine1)
            If cycle <> Len(TextLine1) Then
                If HexBuffer(cycle + 1) & HexBuffer2(cycle) <> "" Then
                    RevHexBuffer(i) = HexBuffer(cycle + 1) & HexBuffer2(cycle)
                    i = i + 1
                End If

            Else
                If HexBuffer2(cycle) <> "" Then
                    RevHexBuffer(i) = HexBuffer2(cycle)
                End If
            End If
        Next
        Text = ""
        For cycle = 0 To i
            If RevHexBuffer(cycle) <> "" Then
                Text = Text & Hex1(RevHexBuffer(cycle))
            End If
        Next

        ConvToHex = Text
        TextLine1 = ""
    End Function
    ''' <summary>
    ''' Reads y as a string of binary digits, adding each digit times a doubling weight from the
    ''' right, then formats the sum with hex2: "110100" gives 52 and "34".
    ''' </summary>
    Public Function Hex1(ByVal y) As Object

        Dim sum As Integer
        Dim mult As Integer
        Dim x1 As Integer

        Dim id As String
        x1 = Len(y)
        id = ""
        sum = 0
        mult = 1

        While x1 > 0
            id = Mid(y, x1, 1) * mult
            x1 = x1 - 1
            mult = mult * 2
            sum = sum + id
        End While

        Hex1 = hex2(sum)
    End Function
    ''' <summary>
    ''' Returns the seven low bits of a character code as a string of "0" and "1", most significant
    ''' first; the 128 bit is computed into a but left out of the result, so 233 and 105 both give
    ''' "1101001".
    ''' </summary>
    Public Function binary(ByVal Ascii As Integer) As Object

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g As Integer
        Dim h As Integer

        If Ascii < 128 Then
            a = 0
        Else
            a = 1
            Ascii = Ascii - 128
        End If

        If Ascii < 64 Then
            b = 0
        Else
            b = 1
            Ascii = Ascii - 64
        End If

        If Ascii < 32 Then
            c = 0
        Else
            c = 1
            Ascii = Ascii - 32
        End If

        If Ascii < 16 Then
            d = 0
        Else
            d = 1
            Ascii = Ascii - 16
        End If

        If Ascii < 8 Then
            e = 0
        Else
            e = 1
            Ascii = Ascii - 8
        End If

        If Ascii < 4 Then
            f = 0
        Else
            f = 1
            Ascii = Ascii - 4
        End If

        If Ascii < 2 Then
            g = 0
        Else
            g = 1
            Ascii = Ascii - 2
        End If

        If Ascii < 1 Then
            h = 0
        Else
            h = 1
        End If

        Return b & c & d & e & f & g & h

    End Function
    ''' <summary>
    ''' Builds 16-bit hex text, four digits per character as "00" plus hex2 of the code, with "|"
    ''' mapped to "0001"; "A|" gives "00410001". Codes above 255 give more than four digits.
    ''' </summary>
    Public Function ConvToblinkhex(ByVal Text As Object) As Object
        Dim Buffer As String
        Dim Char1 As String
        Dim cycle As Integer
        Dim RecCharCount As Integer

        Buffer = Text
        Text = ""
        RecCharCount = Len(Buffer)
        For cycle = 1 To RecCharCount
            If Mid(Buffer, cycle, 1) = "|" Then
                Char1 = "01"
            Else
                Char1 = hex2(Asc(Mid(Buffer, cycle, 1)))
            End If
            Text = Text & "00" & Char1
            Char1 = ""
        Next
        ConvToblinkhex = Text
    End Function
    ''' <summary>
    ''' Uppercase hex padded to at least two digits, so 10 gives "0A" and 300 gives "12C".
    ''' </summary>
    Public Function hex2(ByVal he) As Object
        hex2 = Hex(he)
        If Len(hex2) = 1 Then hex2 = "0" + hex2
    End Function
    ''' <summary>
    ''' Swaps each pair of digits, padding a lone last digit with F: "12345" gives "2143F5", and an
    ''' empty string gives "".
    ''' </summary>
    Public Function revnum(ByVal numb) As Object
        Dim SwappedDigits As String
        Dim cycle As Integer
        Dim DigitPair As String
        Dim SecondDigit As String
        Dim FirstDigit As String

        cycle = 1
        SwappedDigits = ""
        While cycle <= Len(numb)
            DigitPair = Mid(numb, cycle, 2)
            FirstDigit = Mid(DigitPair, 1, 1)
            SecondDigit = Mid(DigitPair, 2, 1)
            If SecondDigit = "" Then SecondDigit = "F"
            SwappedDigits = SwappedDigits & SecondDigit & FirstDigit
            cycle = cycle + 2
        End While

        revnum = SwappedDigits
    End Function
End Class
