<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Email
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.grdMail = New System.Windows.Forms.DataGridView
        Me.cId = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pChk = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.cFrom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cTo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pSubject = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pMessage = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pAttachement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pStatus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cServer = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cPort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cUser = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cPassword = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.pbar = New System.Windows.Forms.ProgressBar
        Me.lblFromTo = New System.Windows.Forms.Label
        Me.btnStop = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnAttach = New System.Windows.Forms.Button
        Me.txtAttachement = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.txtSubject = New System.Windows.Forms.TextBox
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCompose = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.grdMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdMail
        '
        Me.grdMail.AllowUserToResizeRows = False
        Me.grdMail.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.grdMail.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.grdMail.ColumnHeadersHeight = 25
        Me.grdMail.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cId, Me.pChk, Me.cFrom, Me.cTo, Me.pSubject, Me.pMessage, Me.pAttachement, Me.pStatus, Me.cServer, Me.cPort, Me.cUser, Me.cPassword})
        Me.grdMail.Location = New System.Drawing.Point(6, 5)
        Me.grdMail.Name = "grdMail"
        Me.grdMail.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.grdMail.RowHeadersVisible = False
        Me.grdMail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdMail.Size = New System.Drawing.Size(960, 408)
        Me.grdMail.TabIndex = 0
        '
        'cId
        '
        Me.cId.HeaderText = "Id"
        Me.cId.Name = "cId"
        Me.cId.ReadOnly = True
        Me.cId.Visible = False
        '
        'pChk
        '
        Me.pChk.HeaderText = "Check"
        Me.pChk.Name = "pChk"
        Me.pChk.Width = 50
        '
        'cFrom
        '
        Me.cFrom.HeaderText = "From"
        Me.cFrom.Name = "cFrom"
        Me.cFrom.ReadOnly = True
        Me.cFrom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cFrom.Width = 150
        '
        'cTo
        '
        Me.cTo.HeaderText = "To"
        Me.cTo.Name = "cTo"
        Me.cTo.ReadOnly = True
        Me.cTo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cTo.Width = 150
        '
        'pSubject
        '
        Me.pSubject.HeaderText = "Subject"
        Me.pSubject.Name = "pSubject"
        Me.pSubject.ReadOnly = True
        Me.pSubject.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.pSubject.Width = 200
        '
        'pMessage
        '
        Me.pMessage.HeaderText = "Message"
        Me.pMessage.Name = "pMessage"
        Me.pMessage.ReadOnly = True
        Me.pMessage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.pMessage.Width = 200
        '
        'pAttachement
        '
        Me.pAttachement.HeaderText = "Attachement"
        Me.pAttachement.Name = "pAttachement"
        Me.pAttachement.ReadOnly = True
        Me.pAttachement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.pAttachement.Width = 200
        '
        'pStatus
        '
        Me.pStatus.HeaderText = "Status"
        Me.pStatus.Name = "pStatus"
        Me.pStatus.ReadOnly = True
        Me.pStatus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.pStatus.Width = 75
        '
        'cServer
        '
        Me.cServer.HeaderText = "Server"
        Me.cServer.Name = "cServer"
        Me.cServer.ReadOnly = True
        Me.cServer.Visible = False
        '
        'cPort
        '
        Me.cPort.HeaderText = "Port"
        Me.cPort.Name = "cPort"
        Me.cPort.ReadOnly = True
        Me.cPort.Visible = False
        '
        'cUser
        '
        Me.cUser.HeaderText = "User"
        Me.cUser.Name = "cUser"
        Me.cUser.ReadOnly = True
        Me.cUser.Visible = False
        '
        'cPassword
        '
        Me.cPassword.HeaderText = "Password"
        Me.cPassword.Name = "cPassword"
        Me.cPassword.ReadOnly = True
        Me.cPassword.Visible = False
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(880, 422)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(88, 30)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(5, 422)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(88, 30)
        Me.btnSend.TabIndex = 1
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(98, 422)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(88, 30)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(632, 424)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(240, 24)
        Me.pbar.TabIndex = 2
        '
        'lblFromTo
        '
        Me.lblFromTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFromTo.Location = New System.Drawing.Point(6, 456)
        Me.lblFromTo.Name = "lblFromTo"
        Me.lblFromTo.Size = New System.Drawing.Size(960, 40)
        Me.lblFromTo.TabIndex = 3
        Me.lblFromTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(6, 423)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(88, 30)
        Me.btnStop.TabIndex = 4
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        Me.btnStop.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnAttach)
        Me.Panel1.Controls.Add(Me.txtAttachement)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtMessage)
        Me.Panel1.Controls.Add(Me.txtSubject)
        Me.Panel1.Controls.Add(Me.txtTo)
        Me.Panel1.Controls.Add(Me.txtFrom)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnCompose)
        Me.Panel1.Controls.Add(Me.cmdCancel)
        Me.Panel1.Location = New System.Drawing.Point(152, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(672, 336)
        Me.Panel1.TabIndex = 5
        Me.Panel1.Visible = False
        '
        'btnAttach
        '
        Me.btnAttach.Location = New System.Drawing.Point(407, 295)
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.Size = New System.Drawing.Size(33, 25)
        Me.btnAttach.TabIndex = 13
        Me.btnAttach.Text = "..."
        Me.btnAttach.UseVisualStyleBackColor = True
        '
        'txtAttachement
        '
        Me.txtAttachement.Location = New System.Drawing.Point(64, 296)
        Me.txtAttachement.MaxLength = 250
        Me.txtAttachement.Name = "txtAttachement"
        Me.txtAttachement.Size = New System.Drawing.Size(332, 20)
        Me.txtAttachement.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 298)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Attachment"
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(64, 80)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(592, 208)
        Me.txtMessage.TabIndex = 10
        '
        'txtSubject
        '
        Me.txtSubject.Location = New System.Drawing.Point(64, 54)
        Me.txtSubject.MaxLength = 250
        Me.txtSubject.Name = "txtSubject"
        Me.txtSubject.Size = New System.Drawing.Size(592, 20)
        Me.txtSubject.TabIndex = 9
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(64, 31)
        Me.txtTo.MaxLength = 250
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(592, 20)
        Me.txtTo.TabIndex = 8
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(64, 8)
        Me.txtFrom.MaxLength = 100
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(248, 20)
        Me.txtFrom.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Subject"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "From"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "To"
        '
        'btnCompose
        '
        Me.btnCompose.Location = New System.Drawing.Point(472, 296)
        Me.btnCompose.Name = "btnCompose"
        Me.btnCompose.Size = New System.Drawing.Size(88, 30)
        Me.btnCompose.TabIndex = 3
        Me.btnCompose.Text = "Send"
        Me.btnCompose.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(568, 296)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 30)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(193, 423)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(88, 30)
        Me.btnNew.TabIndex = 6
        Me.btnNew.Text = "New"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Email
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(973, 501)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.lblFromTo)
        Me.Controls.Add(Me.pbar)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.grdMail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Email"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mail Manager 1.0"
        CType(Me.grdMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdMail As System.Windows.Forms.DataGridView
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents pbar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFromTo As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents btnCompose As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnAttach As System.Windows.Forms.Button
    Friend WithEvents txtAttachement As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents cId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents cFrom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cTo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pSubject As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pMessage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pAttachement As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cServer As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPassword As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
