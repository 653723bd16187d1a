' Stand-in for the Windows gdi32 function BitBlt, which can't be had off Windows; GDI is the
' renderer. No device context can be copied from here, so it copies nothing and returns False,
' as BitBlt does when it fails.
Public Module Gdi32
    Public Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
        Return False
    End Function
End Module
