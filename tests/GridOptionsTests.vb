Imports VelbeRel

Public Class GridOptionsTests
    Private ReadOnly fun As New Functions

    ''' <summary>
    ''' Three columns with distinct widths of 60, 150 and 90, so saved settings can be matched
    ''' column by column.
    ''' </summary>
    Private Shared Function NewGrid() As DataGridView
        Dim grid As New DataGridView
        grid.Columns.Add("Code", "Code")
        grid.Columns.Add("Name", "Name")
        grid.Columns.Add("Amount", "Amount")
        grid.Columns(0).Width = 60
        grid.Columns(1).Width = 150
        grid.Columns(2).Width = 90
        Return grid
    End Function

    <Fact>
    Public Sub DataGridOptionsListsTogglesSavesAndResets()
        Dim grid As DataGridView = NewGrid()
        Dim options As New DataGridOptions
        ' Settings are loaded before the dialog is shown. Each listed row holds the column name,
        ' visibility, width and index, all as strings.
        options.LoadDataGridViewSettings(grid, "Customers")
        options.Show()
        Dim list As DataGridView = Dialogs.Find(Of DataGridView)(options, "DataGridView1")
        Assert.Equal(New Object() {"Code", "True", "60", "0"}, {list(0, 0).Value, list(1, 0).Value, list(2, 0).Value, list(3, 0).Value})
        Assert.Equal(New Object() {"Name", "True", "150", "1"}, {list(0, 1).Value, list(1, 1).Value, list(2, 1).Value, list(3, 1).Value})
        Assert.Equal("Amount", list(0, 2).Value)

        list.CurrentCell = list(1, 1)
        ' A double-click on a visibility cell flips it, here from "True" to "False".
        Dialogs.Raise(list, "OnCellDoubleClick", New DataGridViewCellEventArgs(1, 1))
        Assert.Equal("False", list(1, 1).Value)
        Dialogs.Find(Of Button)(options, "btnSave").PerformClick()

        ' Save stores "(index,width,visible)" groups joined by "#$%" under section DataGrid in
        ' GridFilePath. It also applies them to the grid and disposes the dialog.
        Assert.Equal("(0,60,True)#$%(1,150,False)#$%(2,90,True)", fun.ReadINI("DataGrid", "Customers", Declaration.GridFilePath))
        Assert.True(grid.Columns(0).Visible)
        Assert.False(grid.Columns(1).Visible)
        Assert.True(options.IsDisposed)

        options = New DataGridOptions
        options.LoadDataGridViewSettings(grid, "Customers")
        Assert.Equal("False", Dialogs.Find(Of DataGridView)(options, "DataGridView1")(1, 1).Value)
        options.Show()
        ' Reset leaves the stored entry empty.
        Dialogs.Find(Of Button)(options, "btnReset").PerformClick()
        Assert.Equal("", fun.ReadINI("DataGrid", "Customers", Declaration.GridFilePath))

        ' One dialog, loaded and saved twice, stores each column once.
        options = New DataGridOptions
        ' The same dialog is loaded and saved twice. Run's form handler clicks Save on the modal
        ' dialog, and the stored value must not hold any column twice.
        For pass As Integer = 1 To 2
            options.LoadDataGridViewSettings(NewGrid(), "Twice")
            Dialogs.Run(Sub() options.ShowDialog(), Sub(form) Dialogs.Find(Of Button)(form, "btnSave").PerformClick())
        Next
        Assert.Equal("(0,60,True)#$%(1,150,True)#$%(2,90,True)", fun.ReadINI("DataGrid", "Twice", Declaration.GridFilePath))
    End Sub

    <Fact>
    Public Sub LoadDataGridSettingsShowsErrorForMissingColumn()
        Dim grid As DataGridView = NewGrid()
        ' Column 5 does not exist in the three-column grid. Column 1 still takes width 80 before
        ' the single message, which mentions an index.
        fun.WriteINI("DataGrid", "Broken", "(1,80,True)#$%(5,100,False)", Declaration.GridFilePath)
        Dim texts = Dialogs.Run(Sub() fun.LoadDataGridSettings(grid, "Broken"))
        Assert.Equal(80, grid.Columns(1).Width)
        Assert.Single(texts)
        Assert.Contains("index", texts(0), StringComparison.OrdinalIgnoreCase)
        ' The stored setting stays.
        Assert.Equal("(1,80,True)#$%(5,100,False)", fun.ReadINI("DataGrid", "Broken", Declaration.GridFilePath))
    End Sub

    ''' <summary>
    ''' Widths are 600 + 300 × c, giving 600, 900, 1200, 1500 and 1800. Column 2 has no title.
    ''' </summary>
    Private Shared Function NewFlexGrid() As AxMSFlexGridLib.AxMSFlexGrid
        Dim grid As New AxMSFlexGridLib.AxMSFlexGrid
        grid.Rows = 3
        grid.Cols = 5
        Dim titles() As String = {"Code", "Name", "", "City", "Amount"}
        For c As Integer = 0 To 4
            grid.TextMatrix(0, c) = titles(c)
            grid.ColWidth(c) = 600 + 300 * c
            grid.TextMatrix(1, c) = "r1c" & c
        Next
        Return grid
    End Function

    <Fact>
    Public Sub MSFlexGridOptionsListsKeysSaveAndReset()
        Dim grid As AxMSFlexGridLib.AxMSFlexGrid = NewFlexGrid()
        Dim options As New MSFlexGridOptions
        options.LoadMSFlexGridViewSettings(grid, "Stock")
        options.Show()
        Dim list = Dialogs.Find(Of AxMSFlexGridLib.AxMSFlexGrid)(options, "grdSettings")
        Dim edit = Dialogs.Find(Of TextBox)(options, "txtEdit")
        ' The untitled column is not listed.
        Assert.Equal(5, list.Rows)
        Assert.Equal(New String() {"0", "Code", "600", "True"}, {list.TextMatrix(1, 0), list.TextMatrix(1, 1), list.TextMatrix(1, 2), list.TextMatrix(1, 3)})
        Assert.Equal(New String() {"3", "City", "1500", "True"}, {list.TextMatrix(3, 0), list.TextMatrix(3, 1), list.TextMatrix(3, 2), list.TextMatrix(3, 3)})
        ' The dialog opens on row 1, in the visibility column, with the edit box showing that
        ' cell.
        Assert.Equal(New Integer() {1, 3}, {list.Row, list.Col})
        Assert.Equal("True", edit.Text)

        ' F sets False in place. Enter moves down one row, Space turns row 2's True to False, and
        ' T sets it back to True.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.F))
        Assert.Equal("False", list.TextMatrix(1, 3))
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(2, list.Row)
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Space))
        Assert.Equal("False", list.TextMatrix(2, 3))
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.T))
        Assert.Equal("True", list.TextMatrix(2, 3))
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        ' Delete turns row 3's True to False.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.Equal("False", list.TextMatrix(3, 3))
        ' A double-click flips the box and the grid.
        Dialogs.Raise(edit, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("True", edit.Text)
        Assert.Equal("True", list.TextMatrix(3, 3))
        Dialogs.Raise(edit, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("False", list.TextMatrix(3, 3))
        ' Other keys flip what the grid holds, not what the box shows.
        edit.Text = "True"
        ' The grid holds False while the box shows True. A flips the grid's value, giving True.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.A))
        Assert.Equal("True", list.TextMatrix(3, 3))
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        ' The first Enter moves from row 3 to row 4. The second moves past the last row and hides
        ' the box.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.False(edit.Visible)

        Dialogs.Find(Of Button)(options, "cmdSave").PerformClick()
        ' Only titled columns are saved, so index 2 is absent. Widths are the flex grid's own.
        Assert.Equal("(0,600,False)#$%(1,900,True)#$%(3,1500,True)#$%(4,1800,True)", fun.ReadINI("MSFlexGrid", "Stock", Declaration.GridFilePath))
        ' The hidden column 0 gets width 0. The untitled column 2 keeps its 1200.
        Assert.Equal(New Integer() {0, 900, 1200, 1500, 1800}, {grid.ColWidth(0), grid.ColWidth(1), grid.ColWidth(2), grid.ColWidth(3), grid.ColWidth(4)})
        Assert.True(options.IsDisposed)

        options = New MSFlexGridOptions
        options.LoadMSFlexGridViewSettings(grid, "Stock")
        options.Show()
        Assert.Equal("False", Dialogs.Find(Of AxMSFlexGridLib.AxMSFlexGrid)(options, "grdSettings").TextMatrix(1, 3))
        Dialogs.Find(Of Button)(options, "cmdReset").PerformClick()
        Assert.Equal("", fun.ReadINI("MSFlexGrid", "Stock", Declaration.GridFilePath))
    End Sub

    <Fact>
    Public Sub MSFlexGridOptionsClickGoesToVisibleColumn()
        Dim options As New MSFlexGridOptions
        options.LoadMSFlexGridViewSettings(NewFlexGrid(), "Clicks")
        options.Show()
        Dim list = Dialogs.Find(Of AxMSFlexGridLib.AxMSFlexGrid)(options, "grdSettings")
        Dim edit = Dialogs.Find(Of TextBox)(options, "txtEdit")
        ' Row 2, in the name column.
        Dialogs.Raise(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 2, 2 * 16 + 4, 0))
        Assert.Equal(New Integer() {2, 3}, {list.Row, list.Col})
        Assert.Equal(list.TextMatrix(2, 3), edit.Text)
        Assert.True(edit.Visible)
        ' Typed keys: T sets True, and Enter keeps it and moves on.
        options.Activate()
        edit.Focus()
        SendKeys.SendWait("t")
        SendKeys.SendWait("{ENTER}")
        Dialogs.Pump(1000, Function() list.Row = 3)
        Assert.Equal(3, list.Row)
        Assert.Equal("True", list.TextMatrix(2, 3))
        options.Close()
    End Sub

    <Fact>
    Public Sub LoadMSFlexGridSettingsRemovesMalformedSetting()
        Dim grid As AxMSFlexGridLib.AxMSFlexGrid = NewFlexGrid()
        ' "(1,500)" lacks the visibility field. It gives one message, the entry is removed, and
        ' column 1 keeps its original width of 900.
        fun.WriteINI("MSFlexGrid", "Malformed", "(1,500)", Declaration.GridFilePath)
        Dim texts = Dialogs.Run(Sub() fun.LoadMSFlexGridSettings(grid, "Malformed"))
        Assert.Single(texts)
        Assert.Contains("The grid setting will be removed...", texts(0))
        Assert.Equal("", fun.ReadINI("MSFlexGrid", "Malformed", Declaration.GridFilePath))
        Assert.Equal(900, grid.ColWidth(1))
    End Sub
End Class
