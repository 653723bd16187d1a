<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreview))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.picExit = New System.Windows.Forms.PictureBox
        Me.picPrint = New System.Windows.Forms.PictureBox
        Me.picLastPage = New System.Windows.Forms.PictureBox
        Me.picNextPage = New System.Windows.Forms.PictureBox
        Me.picPreviousPage = New System.Windows.Forms.PictureBox
        Me.picFirstPage = New System.Windows.Forms.PictureBox
        Me.txtPageNo = New System.Windows.Forms.TextBox
        Me.cmdExit = New System.Windows.Forms.Button
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.DocumentScreen = New System.Windows.Forms.Panel
        Me.Document = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.picExit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLastPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNextPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreviousPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFirstPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DocumentScreen.SuspendLayout()
        CType(Me.Document, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.GhostWhite
        Me.Panel1.Controls.Add(Me.picExit)
        Me.Panel1.Controls.Add(Me.picPrint)
        Me.Panel1.Controls.Add(Me.picLastPage)
        Me.Panel1.Controls.Add(Me.picNextPage)
        Me.Panel1.Controls.Add(Me.picPreviousPage)
        Me.Panel1.Controls.Add(Me.picFirstPage)
        Me.Panel1.Controls.Add(Me.txtPageNo)
        Me.Panel1.Controls.Add(Me.cmdExit)
        Me.Panel1.Location = New System.Drawing.Point(-1, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(757, 32)
        Me.Panel1.TabIndex = 0
        '
        'picExit
        '
        Me.picExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picExit.Image = CType(resources.GetObject("picExit.Image"), System.Drawing.Image)
        Me.picExit.Location = New System.Drawing.Point(199, -3)
        Me.picExit.Name = "picExit"
        Me.picExit.Size = New System.Drawing.Size(36, 36)
        Me.picExit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picExit.TabIndex = 11
        Me.picExit.TabStop = False
        Me.ToolTip.SetToolTip(Me.picExit, "Close")
        '
        'picPrint
        '
        Me.picPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPrint.Image = CType(resources.GetObject("picPrint.Image"), System.Drawing.Image)
        Me.picPrint.Location = New System.Drawing.Point(161, -6)
        Me.picPrint.Name = "picPrint"
        Me.picPrint.Size = New System.Drawing.Size(37, 39)
        Me.picPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPrint.TabIndex = 10
        Me.picPrint.TabStop = False
        Me.ToolTip.SetToolTip(Me.picPrint, "Print")
        '
        'picLastPage
        '
        Me.picLastPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLastPage.Image = CType(resources.GetObject("picLastPage.Image"), System.Drawing.Image)
        Me.picLastPage.Location = New System.Drawing.Point(122, -5)
        Me.picLastPage.Name = "picLastPage"
        Me.picLastPage.Size = New System.Drawing.Size(39, 39)
        Me.picLastPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLastPage.TabIndex = 9
        Me.picLastPage.TabStop = False
        Me.ToolTip.SetToolTip(Me.picLastPage, "End Page")
        '
        'picNextPage
        '
        Me.picNextPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picNextPage.Image = CType(resources.GetObject("picNextPage.Image"), System.Drawing.Image)
        Me.picNextPage.Location = New System.Drawing.Point(83, -5)
        Me.picNextPage.Name = "picNextPage"
        Me.picNextPage.Size = New System.Drawing.Size(39, 39)
        Me.picNextPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picNextPage.TabIndex = 8
        Me.picNextPage.TabStop = False
        Me.ToolTip.SetToolTip(Me.picNextPage, "Next Page")
        '
        'picPreviousPage
        '
        Me.picPreviousPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPreviousPage.Image = CType(resources.GetObject("picPreviousPage.Image"), System.Drawing.Image)
        Me.picPreviousPage.Location = New System.Drawing.Point(44, -5)
        Me.picPreviousPage.Name = "picPreviousPage"
        Me.picPreviousPage.Size = New System.Drawing.Size(39, 39)
        Me.picPreviousPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreviousPage.TabIndex = 7
        Me.picPreviousPage.TabStop = False
        Me.ToolTip.SetToolTip(Me.picPreviousPage, "Previous Page")
        '
        'picFirstPage
        '
        Me.picFirstPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFirstPage.Image = CType(resources.GetObject("picFirstPage.Image"), System.Drawing.Image)
        Me.picFirstPage.Location = New System.Drawing.Point(5, -5)
        Me.picFirstPage.Name = "picFirstPage"
        Me.picFirstPage.Size = New System.Drawing.Size(39, 39)
        Me.picFirstPage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picFirstPage.TabIndex = 6
        Me.picFirstPage.TabStop = False
        Me.ToolTip.SetToolTip(Me.picFirstPage, "Home Page")
        '
        'txtPageNo
        '
        Me.txtPageNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPageNo.Location = New System.Drawing.Point(360, 3)
        Me.txtPageNo.Name = "txtPageNo"
        Me.txtPageNo.Size = New System.Drawing.Size(48, 23)
        Me.txtPageNo.TabIndex = 5
        Me.txtPageNo.Text = "1"
        Me.txtPageNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPageNo.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.FlatAppearance.BorderColor = System.Drawing.Color.SlateGray
        Me.cmdExit.FlatAppearance.BorderSize = 2
        Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExit.Location = New System.Drawing.Point(424, 1)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(47, 27)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "E&xit"
        Me.cmdExit.UseVisualStyleBackColor = True
        Me.cmdExit.Visible = False
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(8, 450)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(173, 21)
        Me.HScrollBar1.TabIndex = 2
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(439, 40)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(21, 407)
        Me.VScrollBar1.SmallChange = 10
        Me.VScrollBar1.TabIndex = 3
        '
        'DocumentScreen
        '
        Me.DocumentScreen.BackColor = System.Drawing.SystemColors.ControlDark
        Me.DocumentScreen.Controls.Add(Me.Document)
        Me.DocumentScreen.Location = New System.Drawing.Point(8, 40)
        Me.DocumentScreen.Name = "DocumentScreen"
        Me.DocumentScreen.Size = New System.Drawing.Size(428, 407)
        Me.DocumentScreen.TabIndex = 4
        '
        'Document
        '
        Me.Document.BackColor = System.Drawing.Color.White
        Me.Document.Location = New System.Drawing.Point(9, 7)
        Me.Document.Name = "Document"
        Me.Document.Size = New System.Drawing.Size(155, 147)
        Me.Document.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Document.TabIndex = 1
        Me.Document.TabStop = False
        '
        'Timer1
        '
        '
        'ToolTip
        '
        Me.ToolTip.IsBalloon = True
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Print Preview 2.0"
        '
        'PrintPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(781, 550)
        Me.Controls.Add(Me.DocumentScreen)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "PrintPreview"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Print Preview 2.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picExit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLastPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNextPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreviousPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFirstPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DocumentScreen.ResumeLayout(False)
        CType(Me.Document, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents DocumentScreen As System.Windows.Forms.Panel
    Friend WithEvents txtPageNo As System.Windows.Forms.TextBox
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents Document As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents picFirstPage As System.Windows.Forms.PictureBox
    Friend WithEvents picExit As System.Windows.Forms.PictureBox
    Friend WithEvents picPrint As System.Windows.Forms.PictureBox
    Friend WithEvents picLastPage As System.Windows.Forms.PictureBox
    Friend WithEvents picNextPage As System.Windows.Forms.PictureBox
    Friend WithEvents picPreviousPage As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
