''' <summary>
''' A user control that puts a DataGridView (DataGrid) under a DALRERIXTextbox (EditBox), so that
''' all typing happens in the box and not in the grid's own cells. AddColumn makes every column
''' read-only, and AddRows fills a row from one separator-delimited string. Clicking a cell,
''' entering the control, or pressing Enter or Ctrl+arrow in the box runs PositionTextbox. It finds
''' the nearest editable column, wrapping to the next row and appending one when needed, lays the
''' box over that cell and loads its value. EditBox_TextChanged then writes each change straight
''' back to that cell. The ExcemptColumns and NumericColumns lists are parsed into arrays that
''' PositionTextbox checks, and StopEdit switches the overlay off.
''' </summary>
<ComClass()> Public Class DALRERIXGrid
    ''' <summary>
    ''' Members start at 1 so that each one has the same integer as the like-named
    ''' DataGridViewCellBorderStyle member, where 0 is Custom. The CellBorderStyle getter returns
    ''' the grid's value without mapping, so it relies on this match; reordering members would break
    ''' it.
    ''' </summary>
    Public Enum CellBorderType
        SingleNormal = 1
        Raised
        Sunken
        None
        SingleVertical
        RaisedVertical
        SunkenVertical
        SingleHorizontal
        RaisedHorizontal
        SunkenHorizontal
    End Enum
    ''' <summary>
    ''' Same integer order as DataGridViewHeaderBorderStyle, with Custom at 0. The getter returns
    ''' the grid's value as is and relies on that order.
    ''' </summary>
    Public Enum ColumnHeaderBorderType
        Custom
        SingleNormal
        Raised
        Sunken
        None
    End Enum
    ''' <summary>
    ''' Matches DataGridViewSelectionMode member by member: CellSelect is 0 and ColumnHeaderSelect
    ''' is 4. SelectMode's getter depends on that.
    ''' </summary>
    Public Enum SelectionType
        CellSelect
        FullRowSelect
        FullColumnSelect
        RowHeaderSelect
        ColumnHeaderSelect
    End Enum
    ''' <summary>
    ''' Numbered 0 to 3 like System.Windows.Forms.ScrollBars (None, Horizontal, Vertical, Both),
    ''' which the ScrollBars getter relies on.
    ''' </summary>
    Public Enum ScrollBarsType
        None
        HorizontalOnly
        VerticalOnly
        Both
    End Enum
    ''' <summary>
    ''' Delimiter shared by AddRows and the two column lists. A list is split only when its property
    ''' is set, so changing this later leaves lists already parsed as they were.
    ''' </summary>
    Dim _SeparatorText As String = "$"
    ''' <summary>
    ''' AddColumn grows this array to one slot per column, and a slot's index is its column index.
    ''' </summary>
    Dim _ColumnFormat() As String
    Dim _DataCollection() As String
    ''' <summary>
    ''' Starts as an empty array, not Nothing, so the Length loops in isExemptCol and isNumericCol
    ''' work before any list is assigned.
    ''' </summary>
    Dim _ExemptColumn() As String = {}
    Dim _NumericColumn() As String = {}

    ''' <summary>
    ''' Holds the split values of the row most recently added by AddRows.
    ''' </summary>
    Dim _ColArray() As String
    ''' <summary>
    ''' PositionTextbox sets this and _LastRows to the cell it last placed the edit box on.
    ''' </summary>
    Dim _LastCols As Integer
    Dim _LastRows As Integer

    Dim _Cols As Integer
    Dim _Rows As Integer
    Dim _ColumnHeaderText As String
    Dim _ExcemptColumns As String
    Dim _ColumnAlignment As String
    Dim _NumericColumns As String

    ''' <summary>
    ''' When True, PositionTextbox returns at once and DataGrid_CellEnter does not focus the box.
    ''' Since every column is read-only, no editing is possible then.
    ''' </summary>
    Dim _StopEdit As Boolean
    Dim _GridBackColor As System.Drawing.Color
    <System.ComponentModel.Description("Separator for spliting value in DataCollection,Excempt Column etc")> _
Public Property SeparatorText() As String
        Get
            Return _SeparatorText
        End Get
        Set(ByVal Value As String)
            _SeparatorText = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("Set or Get Grid Back Color")> _
    Public Property GridBackColor() As System.Drawing.Color
        Get
            Return _GridBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Also pushed to the grid background. AddColumn copies BackgroundColor into each new
            ' column's SelectionBackColor, so columns added before a change keep the old selection
            ' colour.
            _GridBackColor = Value
            DataGrid.BackgroundColor = Value
        End Set
    End Property
    Public Property GridColor() As System.Drawing.Color
        Get
            Return DataGrid.GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            DataGrid.GridColor = Value
        End Set
    End Property
    <System.ComponentModel.Description("Set or Get Grid Editable or Not Editable")> _
    Public Property StopEdit() As Boolean
        Get
            Return _StopEdit
        End Get
        Set(ByVal Value As Boolean)
            _StopEdit = Value
        End Set
    End Property
    <System.ComponentModel.Description("Remove the rows available in the Grid")> _
Public Property ClearRows() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
            ' Works only as a trigger: assigning True clears the rows, and False does nothing.
            If Value Then
                DataGrid.Rows.Clear()
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Remove the columns available in the Grid")> _
Public Property ClearColumns() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' Rows are removed before columns. _ColumnFormat keeps its old size until the next
                ' AddColumn, which ReDims it to the new count, for example to one slot when the
                ' first column is added again.
                DataGrid.Rows.Clear()
                DataGrid.Columns.Clear()
            End If
        End Set
    End Property
    <System.ComponentModel.Description("Define the column header height")> _
Public Property ColumnHeaderHeight() As Integer
        Get
            Return DataGrid.ColumnHeadersHeight
        End Get
        Set(ByVal Value As Integer)
            DataGrid.ColumnHeadersHeight = Value
        End Set
    End Property

    <System.ComponentModel.Description("Set or Get Grid Scrollbar Type")> _
Public Property ScrollBars() As ScrollBarsType
        Get
            Return DataGrid.ScrollBars
        End Get
        Set(ByVal Value As ScrollBarsType)
            ' The setter maps each member explicitly. A value outside the enum matches no Case, so
            ' the grid keeps its current setting; the same holds for the other enum setters below.
            Select Case Value
                Case ScrollBarsType.Both
                    DataGrid.ScrollBars = System.Windows.Forms.ScrollBars.Both
                Case ScrollBarsType.HorizontalOnly
                    DataGrid.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
                Case ScrollBarsType.None
                    DataGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
                Case ScrollBarsType.VerticalOnly
                    DataGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            End Select
        End Set
    End Property
    <System.ComponentModel.Description("Set or Get Grid Row selection method")> _
Public Property SelectMode() As SelectionType
        Get
            Return DataGrid.SelectionMode
        End Get
        Set(ByVal Value As SelectionType)
            Select Case Value
                Case SelectionType.CellSelect
                    DataGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
                Case SelectionType.ColumnHeaderSelect
                    DataGrid.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                Case SelectionType.FullRowSelect
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                Case SelectionType.FullColumnSelect
                    DataGrid.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                Case SelectionType.RowHeaderSelect
                    DataGrid.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            End Select
        End Set
    End Property
    <System.ComponentModel.Description("Set or Get Grid Column Header Border Style")> _
Public Property ColumnHeaderBorderStyle() As ColumnHeaderBorderType
        Get
            Return DataGrid.ColumnHeadersBorderStyle
        End Get
        Set(ByVal Value As ColumnHeaderBorderType)
            Select Case Value
                Case ColumnHeaderBorderType.Custom
                    DataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Custom
                Case ColumnHeaderBorderType.None
                    DataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
                Case ColumnHeaderBorderType.Raised
                    DataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                Case ColumnHeaderBorderType.SingleNormal
                    DataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                Case ColumnHeaderBorderType.Sunken
                    DataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Sunken
            End Select
        End Set
    End Property
    <System.ComponentModel.Description("Set or Get Hole Grid Cell Border Style")> _
Public Property CellBorderStyle() As CellBorderType
        Get
            Return DataGrid.CellBorderStyle
        End Get
        Set(ByVal Value As CellBorderType)
            Select Case Value
                Case CellBorderType.None
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.None
                Case CellBorderType.Raised
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.Raised
                Case CellBorderType.RaisedHorizontal
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.RaisedHorizontal
                Case CellBorderType.RaisedVertical
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.RaisedVertical
                Case CellBorderType.SingleHorizontal
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                Case CellBorderType.SingleNormal
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.Single
                Case CellBorderType.SingleVertical
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
                Case CellBorderType.Sunken
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.Sunken
                Case CellBorderType.SunkenHorizontal
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.SunkenHorizontal
                Case CellBorderType.SunkenVertical
                    DataGrid.CellBorderStyle = DataGridViewCellBorderStyle.SunkenVertical
            End Select
        End Set
    End Property

    <System.ComponentModel.Description("Define the total number of columns")> _
    Public Property Cols() As Integer
        Get
            Return _Cols
        End Get
        Set(ByVal Value As Integer)
            ' Only stores the number. Neither Cols nor Rows resizes the grid, which grows through
            ' AddColumn, AddRows and the edit box's row appends.
            _Cols = Value
        End Set
    End Property
    <System.ComponentModel.Description("Define the total number of rows")> _
    Public Property Rows() As Integer
        Get
            Return _Rows
        End Get
        Set(ByVal Value As Integer)
            _Rows = Value
        End Set
    End Property
    <System.ComponentModel.Description("Define non editable columns if editable, example '2$5$6' ")> _
    Public Property ExcemptColumns() As String
        Get
            Return _ExcemptColumns
        End Get
        Set(ByVal Value As String)
            ' Parsed at once with the current separator, so SeparatorText must be set before this
            ' list if it differs from "$".
            _ExcemptColumns = Value
            DefineExcemptColumns(_ExcemptColumns)
        End Set
    End Property
    <System.ComponentModel.Description("Define numeric column for calculation purpose, example '2$5$6' ")> _
    Public Property NumericColumns() As String
        Get
            Return _NumericColumns
        End Get
        Set(ByVal Value As String)
            ' Parsed immediately like ExcemptColumns. A listed column gets number-only input when
            ' the edit box lands on it.
            _NumericColumns = Value
            DefineNumericColumns(_NumericColumns)
        End Set
    End Property
    <System.ComponentModel.Description("Set value to the specified cell")> _
    Public Sub SetColumnsValues(ByVal pRow As Integer, ByVal pCol As Integer, ByVal pValue As String)
        ' Row and column are zero-based grid indexes. An index outside the grid throws from the
        ' collection indexer.
        DataGrid.Rows(pRow).Cells(pCol).Value = pValue
    End Sub
    <System.ComponentModel.Description("Get value from the specified cell")> _
Public Function GetColumnsValues(ByVal pRow As Integer, ByVal pCol As Integer) As String
        ' The cell Value is an Object converted to String on return, so a cell that was never set
        ' returns Nothing.
        Return DataGrid.Rows(pRow).Cells(pCol).Value
    End Function
    <System.ComponentModel.Description("Get Current column number")> _
Public Function GetCurrentCol() As Integer
        ' Needs a current cell. On an empty grid CurrentCell is Nothing and this call throws.
        Return DataGrid.CurrentCell.ColumnIndex
    End Function
    <System.ComponentModel.Description("Set Cursor foucus specified cell")> _
Public Sub SetFocusonCell(ByVal pRow As Integer, ByVal pCol As Integer)
        ' Marks the cell selected but does not change CurrentCell, so the edit box and the target
        ' of EditBox_TextChanged stay where they were.
        DataGrid.Rows(pRow).Cells(pCol).Selected = True

    End Sub
    <System.ComponentModel.Description("Set Cursor foucus specified column")> _
Public Sub SetCurrentCol(ByVal pCol As Integer)
        ' Selects column pCol within the current row, with the same limit as SetFocusonCell:
        ' CurrentCell does not move.
        DataGrid.Rows(DataGrid.CurrentRow.Index).Cells(pCol).Selected = True

    End Sub
    <System.ComponentModel.Description("Set Cursor foucus specified row")> _
     Public Sub SetCurrentRow(ByVal pRow As Integer)
        DataGrid.Rows(pRow).Selected = True
    End Sub
    <System.ComponentModel.Description("Set Font Bold specified row")> _
      Public Sub SetRowBold(ByVal pRow As Integer)
        Dim pFont As System.Drawing.Font
        ' The bold font is built from the grid font, and the FontStyle given replaces the whole
        ' style, so italic or underline are not kept.
        pFont = New System.Drawing.Font(DataGrid.Font, System.Drawing.FontStyle.Bold)
        DataGrid.Rows(pRow).DefaultCellStyle.Font = pFont
    End Sub
    <System.ComponentModel.Description("Set Font Bold specified cell")> _
   Public Sub SetCellBold(ByVal pRow As Integer, ByVal pCol As Integer)
        Dim pFont As System.Drawing.Font
        ' The cell's own style has no font until one is set, so the font it shows is taken.
        pFont = New System.Drawing.Font(DataGrid.Rows(pRow).Cells(pCol).InheritedStyle.Font, System.Drawing.FontStyle.Bold)
        DataGrid.Rows(pRow).Cells(pCol).Style.Font = pFont
    End Sub
    <System.ComponentModel.Description("Get Current row number")> _
Public Function GetCurrentRow() As Integer
        Return DataGrid.CurrentRow.Index
    End Function
    <System.ComponentModel.Description("Set Back Color for specified cell")> _
    Public Sub CellBackColor(ByVal pRow As Integer, ByVal pCol As Integer, ByVal pValue As System.Drawing.Color)
        ' The cell's own Style overrides the row and column defaults, so this colour wins over
        ' SetRowBold's row style and the column style from AddColumn.
        DataGrid.Rows(pRow).Cells(pCol).Style.BackColor = pValue
    End Sub
    <System.ComponentModel.Description("Set fore Color for specified cell")> _
Public Sub CellForeColor(ByVal pRow As Integer, ByVal pCol As Integer, ByVal pValue As System.Drawing.Color)
        DataGrid.Rows(pRow).Cells(pCol).Style.ForeColor = pValue
    End Sub
    ''' <summary>
    ''' Strips one leading and one trailing separator, then splits: "$2$5$" becomes "2$5" and then
    ''' {"2","5"}. Only one character is compared with the separator, so a longer separator still
    ''' splits but is not trimmed. A doubled edge like "$$2" keeps one, giving {"","2"}, and the
    ''' blank entry is skipped by isExemptCol.
    ''' </summary>
    Private Sub DefineExcemptColumns(ByVal pText As String)
        ' Len of Nothing is 0, so a Nothing or empty list skips trimming. Split then returns one
        ' empty string, which the lookups ignore.
        If Len(pText) > 0 Then
            If Strings.Left(pText, 1) = _SeparatorText Then
                pText = Strings.Right(pText, Len(pText) - 1)
            End If
            If Strings.Right(pText, 1) = _SeparatorText Then
                pText = Strings.Left(pText, Len(pText) - 1)
            End If
        End If
        _ExemptColumn = Split(pText, _SeparatorText)
    End Sub
    ''' <summary>
    ''' Same trimming and splitting as DefineExcemptColumns, feeding isNumericCol instead.
    ''' </summary>
    Private Sub DefineNumericColumns(ByVal pText As String)
        If Len(pText) > 0 Then
            If Strings.Left(pText, 1) = _SeparatorText Then
                pText = Strings.Right(pText, Len(pText) - 1)
            End If
            If Strings.Right(pText, 1) = _SeparatorText Then
                pText = Strings.Left(pText, Len(pText) - 1)
            End If
        End If
        _NumericColumn = Split(pText, _SeparatorText)
    End Sub
    <System.ComponentModel.Description("Set value to the entire specified row. The column data separate by separator property")> _
    Public Sub AddRows(ByVal DataCollection As String)
        ' With no columns the call is ignored silently, so columns must be added first.
        If DataGrid.ColumnCount > 0 Then
            If Len(DataCollection) > 0 Then
                If Strings.Left(DataCollection, 1) = _SeparatorText Then
                    DataCollection = Strings.Right(DataCollection, Len(DataCollection) - 1)
                End If
                If Strings.Right(DataCollection, 1) = _SeparatorText Then
                    DataCollection = Strings.Left(DataCollection, Len(DataCollection) - 1)
                End If
            End If
            ' "A$B$C" gives {"A","B","C"}, one value per column from the left. Fewer values than
            ' columns leave the remaining cells empty.
            _ColArray = Split(DataCollection, _SeparatorText)
            DataGrid.Rows.Add(_ColArray)
            ' The box gets the row-header font first, so its height follows that font. The new row
            ' is then given exactly that height, so the overlay covers the row when
            ' PositionTextbox places it.
            EditBox.Font = DataGrid.RowHeadersDefaultCellStyle.Font
            DataGrid.Rows(DataGrid.Rows.Count - 1).Height = EditBox.Height

        End If
    End Sub
    <System.ComponentModel.Description("Add new column with their properties")> _
    Public Sub AddColumn(ByVal pHeader As String, ByVal pColWidth As Integer, ByVal pAlignment As DataGridViewContentAlignment, Optional ByVal pFormat As String = "")
        Dim Ncol As Integer
        ' The column count is taken before the add, so it is the index the new column receives.
        Ncol = DataGrid.Columns.Count
        DataGrid.Columns.Add(pHeader, pHeader)
        DataGrid.Columns(Ncol).DataPropertyName = pHeader
        DataGrid.Columns(Ncol).Width = pColWidth
        DataGrid.Columns(Ncol).DefaultCellStyle.Alignment = pAlignment
        ' The selection colour equals the background, so selected cells show no highlight under
        ' the overlay.
        DataGrid.Columns(Ncol).DefaultCellStyle.SelectionBackColor = DataGrid.BackgroundColor
        ' Read-only keeps the grid from opening its own editor, so all typing goes through
        ' EditBox. Setting Value from code still works.
        DataGrid.Columns(Ncol).ReadOnly = True
        DataGrid.Columns(Ncol).Resizable = DataGridViewTriState.True
        EditBox.Font = DataGrid.RowHeadersDefaultCellStyle.Font
        ' The row template height is set to match, so rows that PositionTextbox or EditBox_KeyDown
        ' append with Rows.Add("") have the box's height as well.
        DataGrid.RowTemplate.Height = EditBox.Height
        ' ReDim Preserve to Ncol gives indexes 0..Ncol, one slot per column, and keeps earlier
        ' entries.
        ReDim Preserve _ColumnFormat(Ncol)

    End Sub
  
    Private Sub DataGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid.CellClick
        PositionTextbox()
    End Sub
    Private Sub PositionTextbox()
        Dim pcol As Integer
        Dim pRow As Integer
        Dim IsEditStart As Boolean
        Dim i As Integer
        Dim pRect As Rectangle
        pRect = New Rectangle()

        ' No cells to edit. The later code reads CurrentCell and Item, which need at least one row
        ' and one column.
        If DataGrid.ColumnCount <= 0 Or DataGrid.RowCount <= 0 Then
            Exit Sub
        End If
        If Not _StopEdit Then
            pcol = DataGrid.CurrentCell.ColumnIndex
            pRow = DataGrid.CurrentCell.RowIndex

            IsEditStart = False
            ' Scans from the clicked column rightward, including it, for the first column that is
            ' neither exempt nor zero-width. With exempt "0$1" and a click on column 1, column 2
            ' is chosen.
            For i = pcol To DataGrid.Columns.Count - 1
                If Not isExemptCol(i) And DataGrid.Columns(i).Width > 0 Then
                    IsEditStart = True
                    pcol = i
                    GoTo skipfoundeditstart
                End If
            Next
skipfoundeditstart:
            ' Nothing editable to the right, so the box moves to the next row, appending an empty
            ' row when on the last. It then scans again from column 0. If every column is exempt,
            ' pcol keeps the clicked column and the box lands there on the new row.
            If Not IsEditStart Then
                If DataGrid.RowCount > (pRow + 1) Then
                    pRow = pRow + 1
                Else
                    DataGrid.Rows.Add("")
                    pRow = pRow + 1
                End If
                IsEditStart = False
                For i = 0 To DataGrid.Columns.Count - 1
                    If Not isExemptCol(i) And DataGrid.Columns(i).Width > 0 Then
                        IsEditStart = True
                        pcol = i
                        GoTo skipfoundeditstart2
                    End If
                Next
            End If
skipfoundeditstart2:
            ' CurrentCell is moved before the box text is loaded. Setting it raises CellEnter,
            ' which focuses the box, and it makes the TextChanged write-back below target the new
            ' cell rather than the one just left.
            DataGrid.CurrentCell = DataGrid.Item(pcol, pRow)

            ' The display rectangle is in grid client coordinates. Adding DataGrid.Left and Top
            ' converts it to this control's coordinates, and the resize handler keeps both at 0. A
            ' cell scrolled out of view gives an empty rectangle.
            pRect = DataGrid.GetCellDisplayRectangle(DataGrid.CurrentCell.ColumnIndex,
          DataGrid.CurrentCell.RowIndex, False)

            EditBox.SetBounds(pRect.X + DataGrid.Left,
         pRect.Y + DataGrid.Top, pRect.Width, pRect.Height)

            ' Assigning Text raises TextChanged, which writes the same value back into the current
            ' cell.
            EditBox.Text = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex, DataGrid.CurrentCell.RowIndex).Value
            ' The input mode is reset on every move, so leaving a numeric column returns the box
            ' to plain text with no number format.
            If isNumericCol(DataGrid.CurrentCell.ColumnIndex) Then
                EditBox.InputType = DALRERIXTextbox.Input_Type.Number_Only
                EditBox.NumberFormat = "0.00"
            Else
                EditBox.InputType = DALRERIXTextbox.Input_Type.Normal_Text
                EditBox.NumberFormat = ""
            End If
            EditBox.Visible = True
            EditBox.BringToFront()
            ' Selecting all makes the first keystroke replace the cell's value instead of
            ' appending to it.
            EditBox.SelectAll()
            EditBox.Focus()
            _LastCols = pcol
            _LastRows = pRow
        End If

    End Sub
    ''' <summary>
    ''' Column numbers are zero-based grid indexes. Val reads the leading number, so " 3" matches
    ''' column 3. Until ExcemptColumns is assigned, no column is exempt.
    ''' </summary>
    Private Function isExemptCol(ByVal pCol As Integer) As Boolean
        Dim i As Integer
        ' Stops at the first match. If the loop ends without a match the function value was never
        ' assigned, so it returns False.
        For i = 0 To _ExemptColumn.Length - 1
            If Trim(_ExemptColumn(i)) <> "" Then
                If Val(_ExemptColumn(i)) = pCol Then
                    isExemptCol = True
                    GoTo skipexemptcolcheck
                End If
            End If
        Next
skipexemptcolcheck:
    End Function
    ''' <summary>
    ''' Same matching rules as isExemptCol. Until NumericColumns is assigned, no column is numeric.
    ''' </summary>
    Private Function isNumericCol(ByVal pCol As Integer) As Boolean
        Dim i As Integer
        ' Stops at the first matching entry, exactly like isExemptCol.
        For i = 0 To _NumericColumn.Length - 1
            If Trim(_NumericColumn(i)) <> "" Then
                If Val(_NumericColumn(i)) = pCol Then
                    isNumericCol = True
                    GoTo skipnumericcolcheck
                End If
            End If
        Next
skipnumericcolcheck:
    End Function

    Private Sub EditBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EditBox.KeyDown
        ' Enter moves one column right, or at the last column to column 0 of the next row,
        ' appending a row when at the end. PositionTextbox then skips exempt columns from there,
        ' so three columns with exempt "1" go 0 to 2 and then to the next row.
        If e.KeyCode = Keys.Enter Then
            If DataGrid.ColumnCount > (DataGrid.CurrentCell.ColumnIndex + 1) Then
                DataGrid.CurrentCell = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex + 1, DataGrid.CurrentCell.RowIndex)
            Else
                Dim pCol As Integer
                Dim pRow As Integer
                pCol = 0
                pRow = DataGrid.CurrentCell.RowIndex
                If (pRow + 1) >= DataGrid.RowCount Then
                    DataGrid.Rows.Add("")
                End If
                DataGrid.CurrentCell = DataGrid.Item(pCol, pRow + 1)
            End If
            PositionTextbox()
        ElseIf e.Control And e.KeyCode = Keys.Up Or e.Control And e.KeyCode = Keys.Down Or _
        e.Control And e.KeyCode = Keys.Left Or e.Control And e.KeyCode = Keys.Right Then

            ' Ctrl+arrows move one cell and stop at the edges without appending rows.
            ' PositionTextbox still moves right past exempt columns, so Ctrl+Left onto an exempt
            ' column can land back on the column just left.
            If e.Control And e.KeyCode = Keys.Right Then
                If DataGrid.ColumnCount > (DataGrid.CurrentCell.ColumnIndex + 1) Then
                    DataGrid.CurrentCell = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex + 1, DataGrid.CurrentCell.RowIndex)
                    PositionTextbox()
                End If

            ElseIf e.Control And e.KeyCode = Keys.Left Then
                If DataGrid.CurrentCell.ColumnIndex > 0 Then
                    DataGrid.CurrentCell = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex - 1, DataGrid.CurrentCell.RowIndex)
                    PositionTextbox()
                End If
            ElseIf e.Control And e.KeyCode = Keys.Up Then
                If DataGrid.CurrentCell.RowIndex > 0 Then
                    DataGrid.CurrentCell = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex, DataGrid.CurrentCell.RowIndex - 1)
                    PositionTextbox()
                End If
            ElseIf e.Control And e.KeyCode = Keys.Down Then
                ' Unlike Enter, Ctrl+Down stops at the last row instead of adding one.
                If DataGrid.RowCount > (DataGrid.CurrentCell.RowIndex + 1) Then
                    DataGrid.CurrentCell = DataGrid.Item(DataGrid.CurrentCell.ColumnIndex, DataGrid.CurrentCell.RowIndex + 1)
                    PositionTextbox()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every keystroke is written into the current cell at once; there is no separate commit step.
    ''' Columns are read-only, but that only blocks grid editing, not setting Value from code.
    ''' With no current cell, as after the rows are cleared, the text goes nowhere.
    ''' </summary>
    Private Sub EditBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditBox.TextChanged
        If DataGrid.CurrentCell Is Nothing Then Exit Sub
        DataGrid.Item(DataGrid.CurrentCell.ColumnIndex, DataGrid.CurrentCell.RowIndex).Value = EditBox.Text
    End Sub
    ''' <summary>
    ''' Entering the control places the box on the current cell straight away, so keyboard focus
    ''' arrives ready to edit.
    ''' </summary>
    Private Sub DALRERIXGrid_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        PositionTextbox()
    End Sub

    Private Sub DataGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid.CellEnter
        ' Moving between cells keeps focus in the box while editing is on. Clicks are handled
        ' separately by DataGrid_CellClick, which also repositions the box.
        If Not _StopEdit And DataGrid.Rows.Count > 0 Then
            EditBox.Focus()
        End If
    End Sub

    Private Sub DALRERIXGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The grid fills the control from the origin. PositionTextbox's offset by DataGrid.Left
        ' and Top assumes this layout.
        DataGrid.Left = 0
        DataGrid.Top = 0
        DataGrid.Width = Me.Width
        DataGrid.Height = Me.Height
    End Sub
End Class
