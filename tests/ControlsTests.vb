Imports VelbeRel

Public Class ControlsTests

    ''' <summary>
    ''' Shows the control on a real, visible form so that its handle exists and it can take focus.
    ''' It then pumps for 100 ms before handing back the same control, typed as T.
    ''' </summary>
    Private Shared Function ShowOnForm(Of T As Control)(ByVal control As T) As T
        Dim form As New Form With {.Width = 500, .Height = 400}
        form.Controls.Add(control)
        form.Show()
        Dialogs.Pump(100)
        Return control
    End Function

    ''' <summary>Without lists, the exempt and numeric columns are never assigned.</summary>
    Private Shared Function NewGrid(Optional ByVal exempt As String = Nothing, Optional ByVal numeric As String = Nothing) As DALRERIXGrid
        ' Builds the same three-column grid as the example with one row a, b, c. It then focuses
        ' the grid so the edit box starts on cell (0, 0), as the second test checks.
        Dim grid As New DALRERIXGrid With {.Width = 450, .Height = 300}
        If exempt IsNot Nothing Then grid.ExcemptColumns = exempt
        If numeric IsNot Nothing Then grid.NumericColumns = numeric
        grid.AddColumn("Code", 60, DataGridViewContentAlignment.MiddleLeft)
        grid.AddColumn("Item", 150, DataGridViewContentAlignment.MiddleLeft)
        grid.AddColumn("Amount", 90, DataGridViewContentAlignment.MiddleRight)
        grid.AddRows("a$b$c")
        ShowOnForm(grid)
        grid.Focus()
        Dialogs.Pump(100)
        Return grid
    End Function

    <Fact>
    Public Sub GridAddsColumnsAndRowsAndSetsCells()
        Dim grid As DALRERIXGrid = NewGrid()
        Assert.Equal(New String() {"a", "b", "c"}, {grid.GetColumnsValues(0, 0), grid.GetColumnsValues(0, 1), grid.GetColumnsValues(0, 2)})
        grid.SetCellBold(0, 1)
        Assert.True(Dialogs.Find(Of DataGridView)(grid, "DataGrid").Rows(0).Cells(1).Style.Font.Bold)
        ' Leading and trailing $ still leave f in column 2, so the empty outer pieces don't become
        ' cells.
        grid.AddRows("$d$e$f$")
        Assert.Equal("f", grid.GetColumnsValues(1, 2))
        grid.SetColumnsValues(1, 1, "changed")
        Assert.Equal("changed", grid.GetColumnsValues(1, 1))
        grid.GridBackColor = Color.Bisque
        Assert.Equal(Color.Bisque, grid.GridBackColor)
        ' After ClearRows the next AddRows goes to row 0.
        grid.ClearRows = True
        ' The edit box is still shown; what is typed now has no cell to go to.
        Dialogs.Find(Of DALRERIXTextbox)(grid, "EditBox").Text = "lost"
        grid.AddRows("x$y$z")
        Assert.Equal("x", grid.GetColumnsValues(0, 0))
    End Sub

    <Fact>
    Public Sub GridEditBoxTypesIntoCurrentCellAndEnterMoves()
        Dim grid As DALRERIXGrid = NewGrid("1", "2")
        Dim edit = Dialogs.Find(Of DALRERIXTextbox)(grid, "EditBox")
        Assert.True(edit.Visible)
        Assert.Equal(New Integer() {0, 0}, {grid.GetCurrentRow(), grid.GetCurrentCol()})
        ' Setting the edit box's text writes straight into the current cell, with no Enter needed.
        edit.Text = "typed"
        Assert.Equal("typed", grid.GetColumnsValues(0, 0))

        ' Enter skips the exempt column 1 and lands on the numeric column 2.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        ' From (0, 0), Enter passes column 1 and stops at column 2. The edit box then takes
        ' Number_Only and format 0.00 and shows that cell's value, c.
        Assert.Equal(New Integer() {0, 2}, {grid.GetCurrentRow(), grid.GetCurrentCol()})
        Assert.Equal(DALRERIXTextbox.Input_Type.Number_Only, edit.InputType)
        Assert.Equal("0.00", edit.NumberFormat)
        Assert.Equal("c", edit.Text)

        ' At the last column of the last row Enter adds a row.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        ' The new row starts at column 0, which isn't numeric, so the edit box goes back to
        ' Normal_Text.
        Assert.Equal(New Integer() {1, 0}, {grid.GetCurrentRow(), grid.GetCurrentCol()})
        Assert.Equal(DALRERIXTextbox.Input_Type.Normal_Text, edit.InputType)
        edit.Text = "second"
        Assert.Equal("second", grid.GetColumnsValues(1, 0))

        ' Ctrl+Up moves one row and stops at the top.
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Up))
        Dialogs.Raise(edit, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Up))
        ' Ctrl+Up keeps the column, and the edit box reloads the cell it lands on, which is row
        ' 0's "typed".
        Assert.Equal(New Integer() {0, 0}, {grid.GetCurrentRow(), grid.GetCurrentCol()})
        Assert.Equal("typed", edit.Text)
    End Sub

    <Fact>
    Public Sub TextboxInputTypesFilterKeys()
        Dim box As DALRERIXTextbox = ShowOnForm(New DALRERIXTextbox With {.AllowBackKey = False})
        For Each type In {DALRERIXTextbox.Input_Type.Number_Only, DALRERIXTextbox.Input_Type.Positive_Number}
            box.InputType = type
            For Each key As Char In "a5.-"
                Dim e As New KeyPressEventArgs(key)
                Dialogs.Raise(box, "OnKeyPress", e)
                ' Handled True means the key is dropped. For both types a is dropped and 5 and .
                ' pass, while - passes for Number_Only and is dropped for Positive_Number.
                Assert.Equal(key = "a"c Or (key = "-"c And type = DALRERIXTextbox.Input_Type.Positive_Number), e.Handled)
            Next
        Next

        box.InputType = DALRERIXTextbox.Input_Type.First_Capital
        box.Text = ""
        ' Activating the form and focusing the box lets SendKeys, which types into whatever has
        ' focus, reach this box.
        box.FindForm().Activate()
        box.Focus()
        ' One key at a time, as typed: the capital is sent back after the first key.
        SendKeys.SendWait("r")
        Dialogs.Pump(1000, Function() box.Text <> "")
        SendKeys.SendWait("avi")
        Dialogs.Pump(1000, Function() box.Text.Length = 4)
        ' Only the first letter is raised, r to R, while avi stays as typed.
        Assert.Equal("Ravi", box.Text)
    End Sub

    <Fact>
    Public Sub TextboxYesNoFlipsAndLeaveFormats()
        Dim box As DALRERIXTextbox = ShowOnForm(New DALRERIXTextbox With {.InputType = DALRERIXTextbox.Input_Type.YesNo_Text, .YesText = "Ha", .NoText = "Na"})
        ' Space gives YesText, another letter such as X gives NoText, and Tab leaves the text
        ' alone.
        Dialogs.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Space))
        Assert.Equal("Ha", box.Text)
        Dialogs.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.X))
        Assert.Equal("Na", box.Text)
        Dialogs.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Tab))
        Assert.Equal("Na", box.Text)
        box.Text = "maybe"
        ' On leave, "maybe", which is neither Ha nor Na, becomes Ha.
        Dialogs.Raise(box, "OnLeave", EventArgs.Empty)
        Assert.Equal("Ha", box.Text)

        box.InputType = DALRERIXTextbox.Input_Type.Number_Only
        box.NumberFormat = "0.00"
        box.Text = "1,234.5 Dr"
        ' Leaving drops the thousands comma and the " Dr" suffix and applies 0.00, so "1,234.5 Dr"
        ' becomes "1234.50".
        Dialogs.Raise(box, "OnLeave", EventArgs.Empty)
        Assert.Equal("1234.50", box.Text)
    End Sub

    <Fact>
    Public Sub TextboxSetDateReadsShorthand()
        ' en-GB reads dates day first, so 5/4 is 5 April, and results come back as dd/MM/yyyy.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Dim box As New DALRERIXTextbox
        Dim fromDate As New Date(2024, 4, 1), toDate As New Date(2025, 3, 31)
        Dim thisYear As String = "/" & Year(Today)
        ' Without validation, a day and month, with or without a slash, take the current year.
        Assert.Equal("05/04" & thisYear, box.SetDate("5/4", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        Assert.Equal("05/04" & thisYear, box.SetDate("0504", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        Assert.Equal("12/11/2024", box.SetDate("12/11/2024", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        ' 31 April doesn't exist, and the result falls back to the first of that month.
        Assert.Equal("01/04/2023", box.SetDate("31/04/2023", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        ' The two-digit year 24 is read as 2024.
        Assert.Equal("12/11/2024", box.SetDate("12/11/24", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))

        ' With validation on, the year comes from the financial year and the date stays in range.
        box.DateValidation = True
        ' The range runs from 1 April 2024 to 31 March 2025, so January takes 2025, and November,
        ' below, takes 2024 even when 2030 is typed.
        Assert.Equal("05/01/2025", box.SetDate("5/1", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        Assert.Equal("12/11/2024", box.SetDate("12/11/2030", fromDate, toDate, DALRERIXTextbox.Date_Mode.Current_Date))
        ' With the range ending on 30 September 2024, 5 November 2024 lies past it and the end
        ' date comes back. The next line clamps the same way to the start date for 5 May, which
        ' falls before 1 June.
        Assert.Equal("30/09/2024", box.SetDate("5/11", fromDate, New Date(2024, 9, 30), DALRERIXTextbox.Date_Mode.Current_Date))
        Assert.Equal("01/06/2024", box.SetDate("5/5", New Date(2024, 6, 1), toDate, DALRERIXTextbox.Date_Mode.Current_Date))
    End Sub

    <Fact>
    Public Sub ProgressPieClampsAndDrawsWedge()
        ' BackColor is white so the corner pixel, outside the circle, can be compared with
        ' Color.White.
        Dim pie As New ProgressPie With {.Width = 100, .Height = 100, .Animate = False, .BackColor = Color.White}
        pie.Value = 150
        Using picture As New Bitmap(100, 100)
            pie.DrawToBitmap(picture, New Rectangle(0, 0, 100, 100))
            ' 150 is read back as 100, so Value is held to that limit.
            Assert.Equal(100.0F, pie.Value)
        End Using
        pie.Value = 50
        Using picture As New Bitmap(100, 100)
            pie.DrawToBitmap(picture, New Rectangle(0, 0, 100, 100))
            ' The wedge fills the right half, from twelve o'clock clockwise.
            Assert.NotEqual(picture.GetPixel(75, 50).ToArgb(), picture.GetPixel(25, 50).ToArgb())
            ' The corner lies outside the pie and keeps BackColor.
            Assert.Equal(Color.White.ToArgb(), picture.GetPixel(1, 1).ToArgb())
        End Using
        ' A Maximum of 0 draws an empty pie.
        pie.Maximum = 0
        Using picture As New Bitmap(100, 100)
            pie.DrawToBitmap(picture, New Rectangle(0, 0, 100, 100))
            ' Even with no wedge the pie's body is painted, so its centre isn't white.
            Assert.NotEqual(Color.White.ToArgb(), picture.GetPixel(50, 50).ToArgb())
        End Using
    End Sub
End Class
