' Stand-in for MSCommLib.MSComm, the MSComm serial-port ActiveX control, which needs COM. Port n is
' the device that the environment variable COMn names, else /dev/ttySn-1; it is opened as a file
' (Mono's SerialPort can't open a pty) and read on a background thread, which polls it so that
' closing the port ends it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Namespace MSCommLib

    Public Class MSComm
        Private mStream As FileStream
        Private mReceived As New StringBuilder
        Private mReader As Thread
        Private mClosing As Boolean

        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public REvents As Short
        End Structure

        Private Declare Function poll Lib "libc" (ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer

        Public Property CommPort() As Short = 1
        Public Property Settings() As String = "9600,n,8,1"

        Public Property PortOpen() As Boolean
            Get
                Return mStream IsNot Nothing
            End Get
            Set(ByVal Value As Boolean)
                If Value And mStream Is Nothing Then
                    Dim device As String = Environment.GetEnvironmentVariable("COM" & CommPort)
                    If String.IsNullOrEmpty(device) Then device = "/dev/ttyS" & (CommPort - 1)
                    ApplySettings(device)
                    mStream = New FileStream(device, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
                    mClosing = False
                    mReader = New Thread(AddressOf ReadLoop)
                    mReader.IsBackground = True
                    mReader.Start(mStream)
                ElseIf Not Value And mStream IsNot Nothing Then
                    Dim stream As FileStream = mStream
                    mStream = Nothing
                    mClosing = True
                    mReader.Join()
                    stream.Close()
                End If
            End Set
        End Property

        ' Settings is "baud,parity,data bits,stop bits", as "9600,n,8,1"; stty puts it on the device.
        Private Sub ApplySettings(ByVal device As String)
            If Not File.Exists(device) Then Throw New IOException("No device at " & device)
            Dim parts() As String = Split(Settings, ",")
            Dim args As String = "-F " & device & " raw -echo " & parts(0)
            Select Case LCase(parts(1))
                Case "n" : args &= " -parenb"
                Case "e" : args &= " parenb -parodd"
                Case "o" : args &= " parenb parodd"
            End Select
            args &= " cs" & parts(2) & If(parts(3) = "2", " cstopb", " -cstopb")
            Dim stty As Process = Process.Start(New ProcessStartInfo("stty", args) With {.UseShellExecute = False})
            stty.WaitForExit()
            If stty.ExitCode <> 0 Then Throw New IOException("Settings not taken by " & device)
        End Sub

        Private Sub ReadLoop(ByVal state As Object)
            Dim stream As FileStream = CType(state, FileStream)
            Dim buffer(255) As Byte
            Dim fds As New PollFd With {.Fd = stream.SafeFileHandle.DangerousGetHandle().ToInt32(), .Events = 1}
            While Not mClosing
                If poll(fds, 1, 20) > 0 Then
                    Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                    If count <= 0 Then Exit While
                    SyncLock mReceived
                        mReceived.Append(Encoding.ASCII.GetString(buffer, 0, count))
                    End SyncLock
                End If
            End While
        End Sub

        Public WriteOnly Property Output() As String
            Set(ByVal Value As String)
                Dim bytes() As Byte = Encoding.ASCII.GetBytes(Value)
                mStream.Write(bytes, 0, bytes.Length)
                mStream.Flush()
            End Set
        End Property

        ' Whatever arrived since the last read, at once; empty when nothing did.
        Public ReadOnly Property Input() As String
            Get
                SyncLock mReceived
                    Input = mReceived.ToString()
                    mReceived.Length = 0
                End SyncLock
            End Get
        End Property
    End Class
End Namespace
