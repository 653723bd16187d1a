''' <summary>
''' Shared state of the grid-settings dialogs: one Functions instance and the INI file that holds
''' the saved column settings.
''' </summary>
Public Module Declaration
    Public fun As New Functions
    Public GridFilePath As String

    Sub New()
        LoadGridFile()
    End Sub

    ''' <summary>
    ''' Points GridFilePath at the settings file beside the program.
    ''' </summary>
    Public Sub LoadGridFile()
        GridFilePath = IO.Path.Combine(Application.StartupPath, "GridSettings.ini")
    End Sub
End Module
