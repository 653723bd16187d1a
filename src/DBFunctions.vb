''' <summary>
''' Compacts a password-protected Jet database into a temporary copy in the same folder, then swaps
''' that copy in for the original, returning True on success.
''' </summary>
Public Class DBFunctions

    Function CompactAndRepair(ByVal DbFilePath As String, ByVal DbPassword As String) As Boolean
        Dim TempFilePath As String = IO.Path.Combine(IO.Path.GetDirectoryName(DbFilePath), "~Compact.mdb")
        Try
            Dim Jet As New JRO.JetEngine
            Jet.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DbFilePath & ";Jet OLEDB:Database Password=" & DbPassword, _
                                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & TempFilePath & ";Jet OLEDB:Database Password=" & DbPassword)
            ' The original is deleted first because File.Move will not replace an existing file.
            IO.File.Delete(DbFilePath)
            IO.File.Move(TempFilePath, DbFilePath)
            CompactAndRepair = True
        Catch ex As Exception
            ' If the delete worked but the move failed, the data survives only in the temporary
            ' file.
            MessageBox.Show("Error Found..." & vbCrLf & "Error No : " & Err.Number & vbCrLf & "Description :" & Err.Description & vbCrLf & vbCrLf & "Line no : " & Err.Erl & vbCrLf & "Procedure name : CompactAndRepair" & vbCrLf & "Module name : DBFunctions")
            CompactAndRepair = False
        End Try
    End Function
End Class
