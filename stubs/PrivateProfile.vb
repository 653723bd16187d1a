' Stand-in for the Windows kernel32 functions GetPrivateProfileString and WritePrivateProfileString,
' which can't be had off Windows. It reads and writes the INI file at the given path itself.
Imports System.IO
Imports System.Text

Public Module PrivateProfile

    Private Function ReadLines(ByVal filePath As String) As List(Of String)
        If File.Exists(filePath) Then Return New List(Of String)(File.ReadAllLines(filePath))
        Return New List(Of String)
    End Function

    Private Function IsSection(ByVal line As String) As Boolean
        line = line.Trim()
        Return line.StartsWith("[") AndAlso line.EndsWith("]")
    End Function

    ' Finds the [section] line and, within it, the key=value line; -1 where there is none. The
    ' section ends at the next section line, or the end of the file.
    Private Sub Find(ByVal lines As List(Of String), ByVal section As String, ByVal key As String, ByRef sectionLine As Integer, ByRef keyLine As Integer, ByRef sectionEnd As Integer)
        sectionLine = -1 : keyLine = -1 : sectionEnd = lines.Count
        For i As Integer = 0 To lines.Count - 1
            If IsSection(lines(i)) Then
                If sectionLine >= 0 Then sectionEnd = i : Exit For
                If String.Compare(lines(i).Trim().Trim("["c, "]"c).Trim(), section.Trim(), True) = 0 Then sectionLine = i
            ElseIf sectionLine >= 0 AndAlso keyLine < 0 AndAlso lines(i).Contains("=") Then
                If String.Compare(lines(i).Substring(0, lines(i).IndexOf("=")).Trim(), key.Trim(), True) = 0 Then keyLine = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Quotes around a value are kept here, whereas Windows strips a matching pair.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal section As String, ByVal key As String, ByVal def As String, ByVal retVal As StringBuilder, ByVal size As Integer, ByVal filePath As String) As Int32
        Dim lines As List(Of String) = ReadLines(filePath)
        Dim sectionLine, keyLine, sectionEnd As Integer
        Find(lines, section, key, sectionLine, keyLine, sectionEnd)
        Dim value As String = def
        If keyLine >= 0 Then value = lines(keyLine).Substring(lines(keyLine).IndexOf("=") + 1).Trim()
        If value Is Nothing Then value = ""
        If value.Length > size - 1 Then value = value.Substring(0, Math.Max(size - 1, 0))
        retVal.Length = 0
        retVal.Append(value)
        Return value.Length
    End Function

    ''' <summary>
    ''' A Nothing val writes "key=" here instead of deleting the key, as Windows does.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal section As String, ByVal key As String, ByVal val As String, ByVal filePath As String) As Long
        Dim lines As List(Of String) = ReadLines(filePath)
        Dim sectionLine, keyLine, sectionEnd As Integer
        Find(lines, section, key, sectionLine, keyLine, sectionEnd)
        If keyLine >= 0 Then
            lines(keyLine) = key & "=" & val
        ElseIf sectionLine >= 0 Then
            lines.Insert(sectionEnd, key & "=" & val)
        Else
            lines.Add("[" & section & "]")
            lines.Add(key & "=" & val)
        End If
        File.WriteAllLines(filePath, lines.ToArray())
        Return 1
    End Function
End Module
