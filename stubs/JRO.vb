' Stand-in for JRO.JetEngine, the Jet engine's COM object, which can't be had here and which no
' served package replaces. CompactDatabase writes the destination file as a copy of the source
' file that the connection strings name; it refuses, as Jet does, when the source is missing or
' the destination already exists.
Imports System.IO

Namespace JRO

    Public Class JetEngine

        Private Shared Function DataSource(ByVal ConnectionString As String) As String
            For Each part As String In Split(ConnectionString, ";")
                If LCase(Trim(Split(part, "=")(0))) = "data source" Then Return Trim(Mid(part, InStr(part, "=") + 1))
            Next
            Throw New ArgumentException("No Data Source in " & ConnectionString)
        End Function

        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim source As String = DataSource(SourceConnection)
            Dim destination As String = DataSource(Destconnection)
            If Not File.Exists(source) Then Throw New FileNotFoundException("Could not find file '" & source & "'.", source)
            If File.Exists(destination) Then Throw New IOException("Database '" & destination & "' already exists.")
            File.Copy(source, destination)
        End Sub
    End Class
End Namespace
