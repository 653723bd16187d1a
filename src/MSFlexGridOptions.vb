''' <summary>
''' Lets the user mark each captioned column of a caller's flex grid as visible or hidden, saves the
''' choices under the report name in an INI file, and reapplies them. LoadMSFlexGridViewSettings
''' must run first: it keeps the source grid and report name in fields and fills grdSettings with
''' one row per captioned column, holding its index, caption, width and visibility. A text box laid
''' over column 3 edits the visibility cell, and the key and double-click handlers write each toggle
''' back into that cell. Save turns every row into one string and Reset writes an empty one; both
''' then pass the source grid to fun.LoadMSFlexGridSettings and close the form.
''' </summary>
Public Class MSFlexGridOptions

    ''' <summary>
    ''' Holds a visibility cell value; KeyDown reloads it from the cell before deciding which way to
    ''' toggle.
    ''' </summary>
    Dim gstrTemp As String
    Dim gReportName As String
    ''' <summary>
    ''' Replaced by the caller's grid in LoadMSFlexGridViewSettings; Save and Reset hand this grid
    ''' on.
    ''' </summary>
    Dim SourceGrid As New AxMSFlexGridLib.AxMSFlexGrid

    Public Sub LoadMSFlexGridViewSettings(ByRef Grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal ReportName As String)
        On Error GoTo Err_LoadMSFlexGridViewSettings
        Dim iloop As Integer
        SourceGrid = Grid
        gReportName = ReportName
        ' Cuts the grid back to its header row, so loading again does not append to old rows.
        grdSettings.Rows = 1
        grdSettings.Cols = 4
        grdSettings.Row = 0
        ' Columns 0 and 2 have zero width and so are hidden, but they still hold the index and
        ' width that Save reads.
        grdSettings.ColWidth(0) = 0
        grdSettings.ColWidth(1) = 3000
        grdSettings.ColWidth(2) = 0
        grdSettings.ColWidth(3) = 1000
        grdSettings.TextMatrix(0, 0) = "ColumnNo"
        grdSettings.TextMatrix(0, 1) = "Column Name"
        grdSettings.TextMatrix(0, 2) = "Col Width"
        grdSettings.TextMatrix(0, 3) = "Visible"
        grdSettings.ColAlignment(1) = 1
        grdSettings.Col = 0
        grdSettings.CellFontBold = True
        grdSettings.Col = 1
        grdSettings.CellFontBold = True
        grdSettings.Col = 2
        grdSettings.CellFontBold = True
        grdSettings.Col = 3
        grdSettings.CellFontBold = True
        For iloop = 0 To Grid.Cols - 1
            ' Columns with a blank header get no row, so Save never writes an entry for them.
            If Trim(Grid.TextMatrix(0, iloop)) <> "" Then
                grdSettings.Rows = grdSettings.Rows + 1
                grdSettings.TextMatrix(grdSettings.Rows - 1, 0) = iloop
                grdSettings.TextMatrix(grdSettings.Rows - 1, 1) = Grid.TextMatrix(0, iloop)
                grdSettings.TextMatrix(grdSettings.Rows - 1, 2) = Grid.ColWidth(iloop)
                ' A width of zero or less counts as hidden: a width of 0 gives "False" and 1500
                ' gives "True".
                If Val(Grid.ColWidth(iloop)) <= 0 Then
                    grdSettings.TextMatrix(grdSettings.Rows - 1, 3) = "False"
                Else
                    grdSettings.TextMatrix(grdSettings.Rows - 1, 3) = "True"
                End If
            End If
        Next

        ' Puts the first column row in column 3, so the text box opens over its visibility cell.
        If grdSettings.Rows > 1 Then
            grdSettings.Row = 1
            grdSettings.Col = 3
        End If

        Call PositionTextBox()
        txtEdit.Focus()

        Exit Sub
' Any error in the setup shows its message and closes the form.
Err_LoadMSFlexGridViewSettings:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Grid Settings")
        Me.Close()
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub PositionTextBox()
        Select Case grdSettings.Col
            Case 3          'Position Text Box
                ' Scales the current cell's position and size by fixed factors and offsets them by
                ' the grid's location, so the box sits over that cell.
                txtEdit.Left = grdSettings.Location.X + (grdSettings.CellLeft * 0.0665)
                txtEdit.Top = grdSettings.Location.Y + (grdSettings.CellTop * 0.0665)
                txtEdit.Width = (grdSettings.ColWidth(grdSettings.Col) * 0.0665)
                txtEdit.Height = (grdSettings.CellHeight) * 0.1
                txtEdit.Visible = True
                txtEdit.Text = grdSettings.TextMatrix(grdSettings.Row, grdSettings.Col)
                ' Records the cell value as it was when the box opened.
                gstrTemp = txtEdit.Text
                txtEdit.SelectAll()
                txtEdit.Focus()
            Case Else
                txtEdit.Visible = False
        End Select
    End Sub

    Private Sub txtEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEdit.DoubleClick
        If txtEdit.Text = "True" Then
            txtEdit.Text = "False"
        Else
            txtEdit.Text = "True"
        End If
        ' Save reads the grid cell, so the toggle is written back to it.
        grdSettings.TextMatrix(grdSettings.Row, 3) = txtEdit.Text
    End Sub

    Private Sub txtEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEdit.KeyDown

        ' Reads the stored cell value, so a toggle starts from the cell and not from what the box
        ' shows.
        gstrTemp = grdSettings.TextMatrix(grdSettings.Row, grdSettings.Col)

        If grdSettings.Col = 3 Then
            If e.KeyCode = Keys.T Then            'SPR707
                txtEdit.Text = "True"
            ElseIf e.KeyCode = Keys.F Then
                txtEdit.Text = "False"
            ElseIf e.KeyCode = Keys.Enter Then    'SPR707
            ElseIf e.KeyCode = Keys.Space Or e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then   'spr584 To delete values leaving them
                ' Space, Delete and Backspace flip the stored value rather than clearing it.
                If gstrTemp = "True" Then
                    txtEdit.Text = "False"
                Else
                    txtEdit.Text = "True"
                End If
            ElseIf gstrTemp <> Nothing And txtEdit.Text = "" Then
                txtEdit.Text = "True"
            Else
                If gstrTemp = "True" Then
                    txtEdit.Text = "False"
                Else
                    txtEdit.Text = "True"
                End If
            End If
            ' Every key writes the text box back to column 3, which is the only column Save reads
            ' for visibility. The key itself is not typed into the box.
            grdSettings.TextMatrix(grdSettings.Row, 3) = txtEdit.Text
            txtEdit.SelectAll()
            ' Stops the key from being typed into the box, so the box only ever holds "True" or
            ' "False".
            e.SuppressKeyPress = True
            ' Enter moves to column 3 of the next row; on the last row it hides the box and moves
            ' focus to Save.
            If e.KeyCode = Keys.Enter Then              'SPR707
                If grdSettings.Rows > (grdSettings.Row + 1) Then
                    grdSettings.Row = grdSettings.Row + 1
                    grdSettings.Col = 3
                    Call PositionTextBox()
                Else
                    txtEdit.Visible = False
                    cmdSave.Focus()
                    Exit Sub
                End If
            End If

        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter with the grid outside column 3 follows the same next-row or Save path.
            If grdSettings.Rows > (grdSettings.Row + 1) Then
                grdSettings.Row = grdSettings.Row + 1
                grdSettings.Col = 3
                Call PositionTextBox()
            Else
                txtEdit.Visible = False
                cmdSave.Focus()
                Exit Sub
            End If
            grdSettings.Col = 3
            Call PositionTextBox()
        ElseIf e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            txtEdit.Visible = False
            grdSettings.Focus()
        End If

    End Sub

    Private Sub txtEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEdit.KeyUp
    End Sub

    Private Sub cmdSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Enter
        ' Hides the box as focus reaches Save, so it stops covering the grid.
        txtEdit.Visible = False
    End Sub

    Private Sub grdSettings_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSettings.ClickEvent
        ' Clicking any cell of a row opens the editor on that row's visibility column.
        grdSettings.Col = 3
        Call PositionTextBox()
    End Sub

    Private Sub grdSettings_KeyDownEvent(ByVal sender As Object, ByVal e As AxMSFlexGridLib.DMSFlexGridEvents_KeyDownEvent) Handles grdSettings.KeyDownEvent
        If e.keyCode = Keys.Enter Then
            grdSettings.Col = 3
            Call PositionTextBox()
        End If
    End Sub

    Private Sub cmdExit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim bValue As Boolean
        Dim iloop As Integer
        Dim newWidth As Long
        ' This local variable hides the field of the same name, so building the string leaves the
        ' editor's stored value unchanged.
        Dim gstrTemp As String

        gstrTemp = ""
        ' Each row becomes "(index,width,visible)" followed by "#$%"; for example, column 2 at
        ' width 1500 shown gives "(2,1500,True)#$%".
        For iloop = 1 To grdSettings.Rows - 1
            If grdSettings.TextMatrix(iloop, 3) = "True" Then
                bValue = True
            Else
                bValue = False
            End If
            newWidth = Val(grdSettings.TextMatrix(iloop, 2))
            ' A zero width is saved as 1000, so a hidden column with width 0 is written as
            ' "(4,1000,False)" and gets a usable width if it is shown again.
            If newWidth = 0 Then
                newWidth = 1000
            End If
            gstrTemp = gstrTemp & "(" & Val(grdSettings.TextMatrix(iloop, 0)) & "," & newWidth & "," & bValue & ")#$%"
        Next

        ' Drops the trailing separator; two rows give "(0,900,True)#$%(2,1000,False)". With no
        ' rows the string stays empty.
        If Len(gstrTemp) > 0 Then
            If Microsoft.VisualBasic.Right(gstrTemp, 3) = "#$%" Then
                gstrTemp = Microsoft.VisualBasic.Left(gstrTemp, Len(gstrTemp) - 3)
            End If
        End If

        ' Writes to section "MSFlexGrid" under the trimmed report name in GridFilePath, then
        ' reapplies the result to the source grid.
        Call fun.WriteINI("MSFlexGrid", Trim(gReportName), gstrTemp, GridFilePath, "")
        Call fun.LoadMSFlexGridSettings(SourceGrid, Trim(gReportName))
        Me.Close()

    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        ' Reset stores an empty value for the report, so the source grid is reloaded with no saved
        ' column settings.
        Call fun.WriteINI("MSFlexGrid", Trim(gReportName), "", GridFilePath, "")
        Call fun.LoadMSFlexGridSettings(SourceGrid, Trim(gReportName))
        Me.Close()
    End Sub

End Class
