''' <summary>
''' The library's example: the licence check first, then one form with its controls and buttons
''' that open its dialogs.
''' </summary>
Module Program
    ''' <summary>
    ''' Grid and FlexGrid live at module level, not in Main, because the button handlers below hand
    ''' them to the options dialogs and the print preview after Main has built the form.
    ''' </summary>
    Dim Grid As New DataGridView With {.Left = 10, .Top = 220, .Width = 300, .Height = 150}
    Dim FlexGrid As New AxMSFlexGridLib.AxMSFlexGrid With {.Left = 320, .Top = 220, .Width = 300, .Height = 150}

    Sub Main()
        Application.EnableVisualStyles()
        ' Unregistered, this shows the registration dialog, then the demo message.
        Call New Register().CheckGenuineProduct()

        ' The form's 660 by 460 size leaves room for the grids, which end at Top 370 (220 + 150),
        ' and for the button row at Top 380.
        Dim MainForm As New Form With {.Text = "VelbeRel example", .Width = 660, .Height = 460}

        Dim EditGrid As New DALRERIXGrid With {.Left = 10, .Top = 10, .Width = 400, .Height = 160}
        ' Column indexes go in as text: here column 0 (Code) is exempt and column 2 (Amount) is
        ' numeric. ControlsTests shows Enter skipping exempt columns, and the edit box switching
        ' to Number_Only with format 0.00 on a numeric column.
        EditGrid.ExcemptColumns = "0"
        EditGrid.NumericColumns = "2"
        EditGrid.AddColumn("Code", 60, DataGridViewContentAlignment.MiddleLeft)
        EditGrid.AddColumn("Item", 150, DataGridViewContentAlignment.MiddleLeft)
        EditGrid.AddColumn("Amount", 90, DataGridViewContentAlignment.MiddleRight)
        ' Each AddRows call adds one row whose cells are split on $ in column order, so
        ' "1$Paper$120.00" fills Code, Item and Amount.
        EditGrid.AddRows("1$Paper$120.00")
        EditGrid.AddRows("2$Ink$45.50")

        ' Number_Only with format 0.00 reformats the text when the box is left; ControlsTests
        ' turns "1,234.5 Dr" into "1234.50" this way.
        Dim TextBox As New DALRERIXTextbox With {.Left = 420, .Top = 10, .Width = 120, .InputType = DALRERIXTextbox.Input_Type.Number_Only, .NumberFormat = "0.00"}
        Dim Pie As New ProgressPie With {.Left = 420, .Top = 40, .Width = 80, .Height = 80, .Value = 40}

        Grid.Columns.Add("Name", "Name")
        Grid.Columns.Add("City", "City")
        Grid.Columns.Add("Amount", "Amount")
        Grid.Rows.Add("Ravi", "Chennai", "1200.00")
        Grid.Rows.Add("Asha", "Pune", "850.00")

        ' Rows and Cols must be set first. The FlexGrid starts with 2 rows and 2 columns, and
        ' TextMatrix can only write cells that already exist, so row 2 or column 2 would be out of
        ' range before this. Row 0 serves as the header row here.
        FlexGrid.Rows = 3
        FlexGrid.Cols = 3
        FlexGrid.TextMatrix(0, 0) = "Name" : FlexGrid.TextMatrix(0, 1) = "City" : FlexGrid.TextMatrix(0, 2) = "Amount"
        FlexGrid.TextMatrix(1, 0) = "Ravi" : FlexGrid.TextMatrix(1, 1) = "Chennai" : FlexGrid.TextMatrix(1, 2) = "1200.00"
        FlexGrid.TextMatrix(2, 0) = "Asha" : FlexGrid.TextMatrix(2, 1) = "Pune" : FlexGrid.TextMatrix(2, 2) = "850.00"

        ' The buttons sit 120 pixels apart and are 110 wide each, all on the row that NewButton
        ' places at Top 380.
        MainForm.Controls.AddRange(New Control() {EditGrid, TextBox, Pie, Grid, FlexGrid,
            NewButton("Grid options", 10, AddressOf OpenGridOptions),
            NewButton("FlexGrid options", 130, AddressOf OpenFlexGridOptions),
            NewButton("Print preview", 250, AddressOf OpenPrintPreview),
            NewButton("Mail manager", 370, AddressOf OpenMailManager)})
        Application.Run(MainForm)
    End Sub

    Private Function NewButton(ByVal Text As String, ByVal Left As Integer, ByVal OnClick As EventHandler) As Button
        Dim Button As New Button With {.Text = Text, .Left = Left, .Top = 380, .Width = 110}
        AddHandler Button.Click, OnClick
        Return Button
    End Function

    Private Sub OpenGridOptions(ByVal sender As Object, ByVal e As EventArgs)
        Dim Options As New DataGridOptions
        Options.LoadDataGridViewSettings(Grid, "Example")
        Options.ShowDialog()
    End Sub

    Private Sub OpenFlexGridOptions(ByVal sender As Object, ByVal e As EventArgs)
        Dim Options As New MSFlexGridOptions
        Options.LoadMSFlexGridViewSettings(FlexGrid, "Example")
        Options.ShowDialog()
    End Sub

    Private Sub OpenPrintPreview(ByVal sender As Object, ByVal e As EventArgs)
        Dim Preview As New PrintPreview
        Preview.PrintSettings = ",Customers,,PDF,,Portrait,11.69,8.27,0.5,0.5,0.5,0.5,True,True,False,,False,1,END,1"
        Preview.CompanyName = "VelbeRel Traders"
        Preview.FooterText = "End of list"
        Preview.LoadGrid(Grid)
        Preview.ApplyPrintAttributes()
        Preview.Show()
    End Sub

    Private Sub OpenMailManager(ByVal sender As Object, ByVal e As EventArgs)
        Dim Mail As New Email
        ' The MariaDB login and the SMTP server that tests/run.sh starts on this machine.
        Mail.MySQLProperties("localhost", "velberel", "velberel", "3306")
        Mail.MailProperties("Example", "office@example.com", "127.0.0.1", "mailer", "secret", "2525")
        Mail.Show()
    End Sub
End Module
