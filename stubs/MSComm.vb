' Stand-in for MSCommLib.MSComm, the MSComm serial-port ActiveX control, which needs COM. Port n is
' the device that the environment variable COMn names, else /dev/ttySn-1; it is opened through libc
' (Mono's SerialPort can't open a pty, and its FileStream shares one buffer between the reading
' thread and the writer) and read on a background thread, which polls it so that closing the
' port ends it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Namespace MSCommLib

    Public Class MSComm
        Private mFd As Integer = -1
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
        Private Declare Function OpenDevice Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
        Private Declare Function ReadDevice Lib "libc" Alias "read" (ByVal fd As Integer, <Out()> ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function WriteDevice Lib "libc" Alias "write" (ByVal fd As Integer, ByVal buffer() As Byte, ByVal count As IntPtr) As IntPtr
        Private Declare Function CloseDevice Lib "libc" Alias "close" (ByVal fd As Integer) As Integer
        Private Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &H100

        Public Property CommPort() As Short = 1
        Public Property Settings() As String = "9600,n,8,1"

        Public Property PortOpen() As Boolean
            Get
                Return mFd >= 0
            End Get
            Set(ByVal Value As Boolean)
                ' Setting PortOpen to True while the port is already open is silently ignored
                ' here, where MSComm raises a port-already-open error.
                If Value And mFd < 0 Then
                    Dim device As String = Environment.GetEnvironmentVariable("COM" & CommPort)
                    If String.IsNullOrEmpty(device) Then device = "/dev/ttyS" & (CommPort - 1)
                    ApplySettings(device)
                    mFd = OpenDevice(device, O_RDWR Or O_NOCTTY)
                    If mFd < 0 Then Throw New IOException("Can't open " & device)
                    mClosing = False
                    mReader = New Thread(AddressOf ReadLoop)
                    mReader.IsBackground = True
                    mReader.Start(mFd)
                ElseIf Not Value And mFd >= 0 Then
                    Dim fd As Integer = mFd
                    mFd = -1
                    mClosing = True
                    mReader.Join()
                    CloseDevice(fd)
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
            Dim buffer(255) As Byte
            Dim fds As New PollFd With {.Fd = CInt(state), .Events = 1}
            While Not mClosing
                If poll(fds, 1, 20) > 0 Then
                    Dim count As Integer = ReadDevice(fds.Fd, buffer, New IntPtr(buffer.Length)).ToInt32()
                    If count <= 0 Then Exit While
                    SyncLock mReceived
                        mReceived.Append(Encoding.ASCII.GetString(buffer, 0, count))
                    End SyncLock
                End If
            End While
        End Sub

        ''' <summary>
        ''' Only a String is taken, encoded as ASCII, so other characters go out as ?. MSComm's
        ''' Output also takes a byte array.
        ''' </summary>
        Public WriteOnly Property Output() As String
            Set(ByVal Value As String)
                Dim bytes() As Byte = Encoding.ASCII.GetBytes(Value)
                If WriteDevice(mFd, bytes, New IntPtr(bytes.Length)).ToInt32() <> bytes.Length Then
                    Throw New IOException("Write to the port failed")
                End If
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
