' Shows one row per column of another grid (header, visibility, width, original index) in
' DataGridView1, where the user can flip visibility and edit widths. Saving packs the rows into
' one INI entry in section "DataGrid", keyed by the report name, and reapplies it to the source
' grid; Reset writes an empty entry instead. LoadDataGridViewSettings must run first, because it
' stores the source grid and the key that both the save and reset handlers use.
Imports System.Windows.Forms
Public Class DataGridOptions

    Dim dg As DataGridView
    Dim nCount As Integer
    Dim linti As Integer
    Dim llngWidth As Long
    Dim lblnCheck As Boolean
    Dim lstrTemp As String
    Dim strDataGridViewFormName As String

    Public Sub LoadDataGridViewSettings(ByVal grd As DataGridView, ByVal pReportName As String)
        Dim lintCnt As Integer
        Dim lstrString(4) As String
        ' Clearing first keeps a second load from appending duplicate rows.
        If Me.DataGridView1.Rows.Count > 0 Then
            Me.DataGridView1.Rows.Clear()
        End If
        strDataGridViewFormName = pReportName
        For lintCnt = 0 To grd.ColumnCount - 1
            lstrString(0) = grd.Columns(lintCnt).HeaderText
            If grd.Columns(lintCnt).Visible = True Then
                lstrString(1) = "True"
            ElseIf grd.Columns(lintCnt).Visible = False Then
                lstrString(1) = "False"
            End If
            ' Width and index go in as strings. The index records the column's position in the
            ' source grid, and the save writes it back.
            lstrString(2) = grd.Columns(lintCnt).Width
            lstrString(3) = lintCnt
            Me.DataGridView1.Rows.Add(lstrString)
        Next
        dg = grd
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' The setting is built afresh on every save of this dialog.
        lstrTemp = ""
        ' The loop stops one short of RowCount, so the last row of DataGridView1 is never written.
        For linti = 0 To DataGridView1.RowCount - 2
            If DataGridView1.Item(1, linti).Value = "True" Then
                lblnCheck = True
            Else
                lblnCheck = False
            End If
            ' Val returns 0 for empty or non-numeric text, so such widths fall back to 100: "abc"
            ' gives 100, while "80px" gives 80.
            llngWidth = Val(DataGridView1.Item(2, linti).Value)
            If llngWidth = 0 Then
                llngWidth = 100
            End If
            ' Each row becomes a tuple followed by a separator. Index 2, width 80 and visible give
            ' "(2,80,True)#$%"; the Boolean concatenates as True or False.
            lstrTemp = lstrTemp & "(" & Val(DataGridView1.Item(3, linti).Value) & "," & llngWidth & "," & lblnCheck & ")" & "#$%"
        Next linti
        If Len(lstrTemp) > 0 Then
            ' The trailing separator is dropped: "(0,100,True)#$%(1,80,False)#$%" becomes
            ' "(0,100,True)#$%(1,80,False)".
            If Strings.Right(lstrTemp, 3) = "#$%" Then
                lstrTemp = Strings.Left(lstrTemp, Len(lstrTemp) - 3)
            End If
        End If
        Declaration.fun.WriteINI("DataGrid", Trim(strDataGridViewFormName), lstrTemp, Declaration.GridFilePath, "")
        ' Reloading from the just-written entry makes the source grid show the change at once.
        Call Declaration.fun.LoadDataGridSettings(dg, Trim(strDataGridViewFormName))
        Me.Close()

    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' Double-clicking the visibility column flips only the exact texts "True" and "False"; any
        ' other text is left as it is.
        If DataGridView1.CurrentCell.ColumnIndex = 1 Then
            If DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value = "True" Then
                DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value = "False"
            ElseIf DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value = "False" Then
                DataGridView1.Item(1, DataGridView1.CurrentCell.RowIndex).Value = "True"
            End If
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Declaration.fun.WriteINI("DataGrid", Trim(strDataGridViewFormName), "", Declaration.GridFilePath, "")
        Call Declaration.fun.LoadDataGridSettings(dg, Trim(strDataGridViewFormName))
        Me.Close()

    End Sub

    ''' <summary>
    ''' Holds the active text editor of DataGridView1, so its focus and key events can be handled.
    ''' </summary>
    Private WithEvents m_edit As DataGridViewTextBoxEditingControl

    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, _
   ByVal e As DataGridViewEditingControlShowingEventArgs) _
   Handles DataGridView1.EditingControlShowing

        ' Get a reference to the edit control.
        m_edit = DirectCast(e.Control, _
            DataGridViewTextBoxEditingControl)

    End Sub

    Private Sub m_edit_GotFocus(ByVal sender As Object, _
    ByVal e As EventArgs) Handles m_edit.GotFocus

        ' Handle GotFocus events.
        If DataGridView1.CurrentCell.ColumnIndex = 1 Then
            ' Tag records the visibility text when editing starts, and KeyUp toggles from it.
            m_edit.Tag = m_edit.Text
        End If

    End Sub

    Private Sub m_edit_KeyPress(ByVal sender As Object, _
      ByVal e As KeyPressEventArgs) Handles m_edit.KeyPress

        ' Handle KeyPress events.
        If DataGridView1.CurrentCell.ColumnIndex = 1 And _
           Asc(e.KeyChar) <> Keys.Enter Then

            Exit Sub

        End If

    End Sub

    Private Sub m_edit_KeyUp(ByVal sender As Object, _
        ByVal e As KeyEventArgs) Handles m_edit.KeyUp
        ' Handle KeyUp events.
        If DataGridView1.CurrentCell.ColumnIndex = 1 Then
            ' Any key released in the visibility column replaces the typed text with the opposite
            ' of Tag: a Tag of "True" gives "False". Updating Tag makes the next key flip it back.
            If m_edit.Tag = "True" Then
                m_edit.Text = "False"
            Else
                m_edit.Text = "True"
            End If
            m_edit.Tag = m_edit.Text
        End If

    End Sub


End Class
