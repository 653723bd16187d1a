Public Class DBFunctions

    Function CompactAndRepair(ByVal DbFilePath As String, ByVal DbPassword As String) As Boolean

    End Function
End Class
