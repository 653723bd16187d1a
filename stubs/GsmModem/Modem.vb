' Stand-in for a GSM modem, a device: it answers on standard input and output the AT commands
' that SMSClass sends, echoing each command line as a modem does, and appends every PDU given to
' AT+CMGS to the file named by its first argument. Run it behind a pty with socat.
Imports System.IO
Imports System.Text

Module Modem
    Private Output As Stream = Console.OpenStandardOutput()

    Private Sub Send(ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        Output.Write(bytes, 0, bytes.Length)
        Output.Flush()
    End Sub

    Private Function Reply(ByVal command As String) As String
        Select Case UCase(command)
            Case "AT", "AT+CMGF=0" : Return ""
            Case "ATI" : Return "SIM900 R11.0"
            Case "AT+CGMI" : Return "SIMCOM_Ltd"
            Case "AT+COPS?" : Return "+COPS: 0,0,""AIRTEL"""
            Case "AT+CBC" : Return "+CBC: 0,100,4200"
            Case "AT+CSQ" : Return "+CSQ: 21,99"
            Case "AT+CSCA?" : Return "+CSCA: ""+919845086006"",145"
        End Select
        Return Nothing
    End Function

    Sub Main(ByVal args() As String)
        Dim input As Stream = Console.OpenStandardInput()
        Dim line As New StringBuilder
        Dim pduLength As Integer = -1
        Dim b As Integer = input.ReadByte()
        While b >= 0
            Dim c As Char = ChrW(b)
            If pduLength >= 0 Then
                ' PDU mode: hex digits up to Ctrl-Z.
                If b = 26 Then
                    File.AppendAllText(args(0), line.ToString() & vbLf)
                    Send(vbCrLf & "+CMGS: 1" & vbCrLf & vbCrLf & "OK" & vbCrLf)
                    line.Length = 0
                    pduLength = -1
                ElseIf Uri.IsHexDigit(c) Then
                    line.Append(c)
                    Send(c)
                End If
            ElseIf c = vbCr Then
                Send(line.ToString() & vbCr)
                Dim command As String = line.ToString().Trim()
                line.Length = 0
                If UCase(command).StartsWith("AT+CMGS=") Then
                    pduLength = Val(Mid(command, 9))
                    Send(vbCrLf & "> ")
                ElseIf Reply(command) Is Nothing Then
                    Send(vbCrLf & "ERROR" & vbCrLf)
                ElseIf Reply(command) = "" Then
                    Send(vbCrLf & "OK" & vbCrLf)
                Else
                    Send(vbCrLf & Reply(command) & vbCrLf & vbCrLf & "OK" & vbCrLf)
                End If
            ElseIf c <> vbLf Then
                line.Append(c)
            End If
            b = input.ReadByte()
        End While
    End Sub
End Module
