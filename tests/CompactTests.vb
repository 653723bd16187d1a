Imports VelbeRel

Public Class CompactTests
    <Fact>
    Public Sub CompactAndRepairKeepsTheFileInPlace()
        ' A fresh folder per run lets GetFiles check that nothing but the database is left behind.
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim path As String = IO.Path.Combine(folder, "accounts.mdb")
        Dim bytes() As Byte = {0, 1, 2, 3, 250, 251}
        IO.File.WriteAllBytes(path, bytes)
        ' The JRO stub copies the file, so the same bytes come back after compacting.
        Assert.True(New DBFunctions().CompactAndRepair(path, "secret"))
        Assert.Equal(bytes, IO.File.ReadAllBytes(path))
        Assert.Equal(New String() {path}, IO.Directory.GetFiles(folder))

        Dim result As Boolean = True
        ' A missing file gives False, exactly one text from Dialogs.Run naming the procedure, and
        ' no new file in the folder.
        Dim texts = Dialogs.Run(Sub() result = New DBFunctions().CompactAndRepair(IO.Path.Combine(folder, "missing.mdb"), "secret"))
        Assert.False(result)
        Assert.Contains("Procedure name : CompactAndRepair", Assert.Single(texts))
        Assert.Equal(New String() {path}, IO.Directory.GetFiles(folder))
    End Sub
End Class
