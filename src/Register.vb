Imports Microsoft.VisualBasic
Imports System.Management

''' <summary>
''' Checks this machine against a code stored in HKCU\Lorsalor, value Keys. Processor and baseboard
''' identifiers are scrambled by Encrypt, turned into an all-digit code by Decrypt, and compared
''' with the stored value.
''' </summary>
Public Class Register
    Dim strDevice As String
    Dim RegistryObject As Microsoft.Win32.RegistryKey

    ''' <summary>
    ''' Returns True only when the trimmed Keys value equals the trimmed result of
    ''' Decrypt(GetSerialNo). On first run the key is created with an empty Keys value, so that
    ''' comparison fails. On a mismatch the KeyRegistor dialog opens modally, with the machine code
    ''' as its label text and the expected code in its Tag. Whatever happens in the dialog, this
    ''' call still returns False.
    ''' </summary>
    Public Function CheckGenuineProduct() As Boolean
        Dim DRegCode As String, MRegCode As String
        Dim objKey As Microsoft.Win32.RegistryKey
        Dim keys As String
        Dim objKeyRegistor As KeyRegistor
        Dim objSubKey As Microsoft.Win32.RegistryKey

        ' The numeric labels in this block are what Err.Erl reports in the catch message. Any
        ' exception here shows that message and returns False, because True is set only after a
        ' successful comparison.
        Try
1:          CheckGenuineProduct = False
2:          objKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Lorsalor", True)
3:          If objKey Is Nothing Then
4:              objSubKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Lorsalor")
5:              objSubKey.SetValue("Keys", "")
6:              objSubKey.Close()
7:
            End If

8:          keys = ReadKeyString("Keys")
9:          DRegCode = GetSerialNo

10:         MRegCode = Trim(Decrypt(DRegCode))
11:         If MRegCode = Trim(keys) Then
12:             CheckGenuineProduct = True
13:
            Else
14:             objKeyRegistor = New KeyRegistor
15:             objKeyRegistor.lblRegCode.Tag = MRegCode
16:             objKeyRegistor.lblRegCode.Text = DRegCode
17:             objKeyRegistor.ShowDialog()
                ' A dialog is not disposed when it closes; left to the finalizer, Mono's Form
                ' disposal fails on the finalizer thread and ends the program.
                objKeyRegistor.Dispose()
18:
            End If
        Catch ex As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : CheckGenuineProduct" & vbCrLf & "Module name : Register")
        End Try
    End Function

    ''' <summary>
    ''' Opens HKCU\Lorsalor read-only and converts the named value with CStr. If the key is absent,
    ''' the exception is caught and shown, and the function returns Nothing.
    ''' </summary>
    Public Function ReadKeyString(ByVal value As String) As String
        Dim objReadKey As Microsoft.Win32.RegistryKey
        Dim objReturn As Object

1:
        Try
2:          objReadKey = Microsoft.Win32.Registry.CurrentUser
3:          objReadKey = objReadKey.OpenSubKey("Lorsalor")
4:          objReturn = objReadKey.GetValue(value)
5:          objReadKey.Close()
6:          ReadKeyString = CStr(objReturn)
7:
        Catch ex As Exception
8:          MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : ReadKeyString" & vbCrLf & "Module name : Register")
9:
        End Try
    End Function

    ''' <summary>
    ''' Joins the 13-character processor part and the 12-character baseboard part into 25 characters
    ''' for Encrypt. On error the message is shown and Nothing is returned.
    ''' </summary>
    Private Function GetSerialNo() As String
1:
        Try
9:          GetSerialNo = Encrypt(GetProcessorID() + GetMotherBoardSerial())
10:
        Catch ex As Exception
11:         MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : GetSerialNo" & vbCrLf & "Module name : Register")
12:
        End Try
    End Function

    Private Function GetProcessorID() As String
        ' Under Resume Next a failed query or a missing ProcessorId is skipped, and the padding
        ' below still yields a result.
        On Error Resume Next
        Dim MyComputer As New SelectQuery("Win32_Processor")
        Dim objSearch As New ManagementObjectSearcher(MyComputer)
        Dim objInstance As ManagementObject
        Dim objItems As ManagementObjectCollection
        Dim strValue As String
        objItems = objSearch.Get

        ' Each instance overwrites strValue, so on a machine with several processors the last
        ' one's ProcessorId is used.
        For Each objInstance In objItems
            strValue = objInstance("ProcessorId").ToString
        Next

        strValue = UCase(strValue & "789456321789456321789456321")
        ' Padding before cutting fixes the length at 13 whatever was read; with nothing read, the
        ' result is the first 13 padding characters.
        GetProcessorID = Left(strValue, 13)
    End Function

    Private Function GetMotherBoardSerial() As String
        On Error Resume Next
        Dim MyComputer As New SelectQuery("Win32_BaseBoard")
        Dim objSearch As New ManagementObjectSearcher(MyComputer)
        Dim objInstance As ManagementObject
        Dim objItems As ManagementObjectCollection
        Dim strValue As String
        objItems = objSearch.Get

        For Each objInstance In objItems
            strValue = objInstance("SerialNumber").ToString
        Next

        strValue = UCase(strValue & "789456321789456321789456321")
        ' Fixed at 12 characters, so GetSerialNo always hands Encrypt 13 + 12 = 25 characters,
        ' even when the baseboard has no serial.
        GetMotherBoardSerial = Left(strValue, 12)
    End Function

    Private Function GetHardDiskSerial() As String
        On Error Resume Next
        Dim MyComputer As New SelectQuery("Win32_PhysicalMedia")
        Dim objSearch As New ManagementObjectSearcher(MyComputer)
        Dim objInstance As ManagementObject
        Dim objItems As ManagementObjectCollection
        Dim strValue As String
        objItems = objSearch.Get

        For Each objInstance In objItems
            strValue = objInstance("SerialNumber").ToString
        Next

        strValue = UCase(strValue & "789456321789456321789456321")
        GetHardDiskSerial = Left(strValue, 5)
    End Function

    Private Function Encrypt(ByVal pString As String) As String
        Dim i As Integer
        Dim str1 As String
        Dim str2 As String
        Dim p As String

        Try
            str1 = Trim(pString)
            str1 = Left(str1 & "789456321789456321789456321", 25)
            For i = 1 To Len(str1)
                ' Keeps characters whose upper-case code runs from A to [ and the digits 1 to 9.
                ' Zeros, dashes, spaces and other symbols are dropped, and a lower-case letter
                ' stays lower-case because the original character is appended. Nothing re-pads the
                ' result: an input with five zeros leaves 20 characters, and below 20 Mid returns
                ' empty strings and the groups shrink.
                If (Asc(UCase(Mid(str1, i, 1))) >= Asc("A") And Asc(UCase(Mid(str1, i, 1))) <= Asc("[")) Or (Asc(Mid(str1, i, 1)) >= Asc("1") And Asc(Mid(str1, i, 1)) <= Asc("9")) Then
                    str2 = str2 + Trim(Mid(str1, i, 1))
                End If
            Next

            str1 = str2
            str2 = ""
            p = str1

            ' Takes characters 1 to 20 once each, in a fixed order, into four dash-separated
            ' groups of five, 23 characters in all; characters 21 to 25 are dropped.
            str2 = str2 & Mid(str1, 7, 1)
            str2 = str2 & Mid(str1, 16, 1)
            str2 = str2 & Mid(str1, 4, 1)
            str2 = str2 & Mid(str1, 8, 1)
            str2 = str2 & Mid(str1, 2, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 9, 1)
            str2 = str2 & Mid(str1, 1, 1)
            str2 = str2 & Mid(str1, 14, 1)
            str2 = str2 & Mid(str1, 10, 1)
            str2 = str2 & Mid(str1, 5, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 13, 1)
            str2 = str2 & Mid(str1, 11, 1)
            str2 = str2 & Mid(str1, 6, 1)
            str2 = str2 & Mid(str1, 18, 1)
            str2 = str2 & Mid(str1, 15, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 20, 1)
            str2 = str2 & Mid(str1, 3, 1)
            str2 = str2 & Mid(str1, 17, 1)
            str2 = str2 & Mid(str1, 12, 1)
            str2 = str2 & Mid(str1, 19, 1)
            Encrypt = str2
        Catch ex As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : Encrypt" & vbCrLf & "Module name : Register")
        End Try
    End Function

    ''' <summary>
    ''' Does not undo Encrypt. It derives from the machine code an all-digit code of four
    ''' dash-separated groups of six, and that code is what Keys must hold to pass
    ''' CheckGenuineProduct.
    ''' </summary>
    Private Function Decrypt(ByVal pString As String) As String
        Dim i As Integer
        Dim str1 As String
        Dim str2 As String

        Try
            str1 = Replace(pString, "-", "")
            ' A full Encrypt result drops to 20 characters once its three dashes are removed;
            ' padding to 25 supplies positions 21 to 24, which are read below.
            str1 = Left(str1 & "789456321789456321789456321", 25)
            For i = 1 To Len(str1)
                ' Each character becomes the last digit of its character code: A (65) becomes 5,
                ' and 7 (55) also becomes 5, so distinct characters can collide.
                str2 = str2 & Right(Trim(CStr(Asc(Mid(str1, i, 1)))), 1)
            Next
            str1 = str2
            str2 = ""

            ' Uses the same order as Encrypt for positions 1 to 20, with positions 21 to 24
            ' inserted one per group to make groups of six; position 25 is never read.
            str2 = str2 & Mid(str1, 7, 1)
            str2 = str2 & Mid(str1, 16, 1)
            str2 = str2 & Mid(str1, 4, 1)
            str2 = str2 & Mid(str1, 8, 1)
            str2 = str2 & Mid(str1, 21, 1)
            str2 = str2 & Mid(str1, 2, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 9, 1)
            str2 = str2 & Mid(str1, 1, 1)
            str2 = str2 & Mid(str1, 22, 1)
            str2 = str2 & Mid(str1, 14, 1)
            str2 = str2 & Mid(str1, 10, 1)
            str2 = str2 & Mid(str1, 5, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 13, 1)
            str2 = str2 & Mid(str1, 11, 1)
            str2 = str2 & Mid(str1, 6, 1)
            str2 = str2 & Mid(str1, 18, 1)
            str2 = str2 & Mid(str1, 24, 1)
            str2 = str2 & Mid(str1, 15, 1)
            str2 = str2 & "-"
            str2 = str2 & Mid(str1, 20, 1)
            str2 = str2 & Mid(str1, 3, 1)
            str2 = str2 & Mid(str1, 17, 1)
            str2 = str2 & Mid(str1, 12, 1)
            str2 = str2 & Mid(str1, 19, 1)
            str2 = str2 & Mid(str1, 23, 1)
            Decrypt = str2
        Catch ex As Exception
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : Decrypt" & vbCrLf & "Module name : Register")
        End Try
    End Function
End Class
