<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DALRERIXGrid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DataGrid = New System.Windows.Forms.DataGridView
        Me.EditBox = New VelbeRel.DALRERIXTextbox
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGrid
        '
        Me.DataGrid.AllowDrop = True
        Me.DataGrid.AllowUserToAddRows = False
        Me.DataGrid.AllowUserToResizeRows = False
        Me.DataGrid.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DataGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Sunken
        Me.DataGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGrid.ColumnHeadersHeight = 25
        Me.DataGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.DataGrid.GridColor = System.Drawing.Color.Black
        Me.DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid.MultiSelect = False
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.ReadOnly = True
        Me.DataGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGrid.RowHeadersVisible = False
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid.ShowCellErrors = False
        Me.DataGrid.ShowCellToolTips = False
        Me.DataGrid.ShowEditingIcon = False
        Me.DataGrid.ShowRowErrors = False
        Me.DataGrid.Size = New System.Drawing.Size(378, 269)
        Me.DataGrid.StandardTab = True
        Me.DataGrid.TabIndex = 0
        '
        'EditBox
        '
        Me.EditBox.AllowBackKey = False
        Me.EditBox.AllowEnterKey = False
        Me.EditBox.BackColor = System.Drawing.Color.White
        Me.EditBox.DateFormat = "dd/MM/yyyy"
        Me.EditBox.DateMode = VelbeRel.DALRERIXTextbox.Date_Mode.[Current_Date]
        Me.EditBox.DateValidation = False
        Me.EditBox.FocusColor = System.Drawing.Color.Azure
        Me.EditBox.FromDate = New Date(2008, 8, 30, 0, 0, 0, 0)
        Me.EditBox.InputType = VelbeRel.DALRERIXTextbox.Input_Type.Normal_Text
        Me.EditBox.Location = New System.Drawing.Point(125, 80)
        Me.EditBox.Name = "EditBox"
        Me.EditBox.NoText = "No"
        Me.EditBox.NumberFormat = ""
        Me.EditBox.OnFocusSelectAll = True
        Me.EditBox.Size = New System.Drawing.Size(110, 20)
        Me.EditBox.TabIndex = 1
        Me.EditBox.ToDate = New Date(2008, 8, 30, 0, 0, 0, 0)
        Me.EditBox.Visible = False
        Me.EditBox.YesText = "Yes"
        '
        'DALRERIXGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.EditBox)
        Me.Controls.Add(Me.DataGrid)
        Me.Name = "DALRERIXGrid"
        Me.Size = New System.Drawing.Size(438, 299)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents EditBox As DALRERIXTextbox

End Class
