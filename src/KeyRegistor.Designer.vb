<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KeyRegistor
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblRegCode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtRegKey1 = New System.Windows.Forms.TextBox()
        Me.cmdRegister = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtRegKey2 = New System.Windows.Forms.TextBox()
        Me.txtRegKey3 = New System.Windows.Forms.TextBox()
        Me.txtRegKey4 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(444, 32)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Lorsalor Technologies"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(440, 26)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Registration"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRegCode
        '
        Me.lblRegCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRegCode.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegCode.Location = New System.Drawing.Point(12, 105)
        Me.lblRegCode.Name = "lblRegCode"
        Me.lblRegCode.Size = New System.Drawing.Size(340, 24)
        Me.lblRegCode.TabIndex = 9
        Me.lblRegCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(133, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Registration Code"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(122, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Registration Key"
        '
        'txtRegKey1
        '
        Me.txtRegKey1.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegKey1.Location = New System.Drawing.Point(12, 152)
        Me.txtRegKey1.MaxLength = 6
        Me.txtRegKey1.Name = "txtRegKey1"
        Me.txtRegKey1.Size = New System.Drawing.Size(84, 29)
        Me.txtRegKey1.TabIndex = 0
        Me.txtRegKey1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdRegister
        '
        Me.cmdRegister.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegister.Location = New System.Drawing.Point(360, 149)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.Size = New System.Drawing.Size(102, 28)
        Me.cmdRegister.TabIndex = 4
        Me.cmdRegister.Text = "&Register"
        Me.cmdRegister.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(360, 104)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(102, 28)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'txtRegKey2
        '
        Me.txtRegKey2.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegKey2.Location = New System.Drawing.Point(99, 152)
        Me.txtRegKey2.MaxLength = 6
        Me.txtRegKey2.Name = "txtRegKey2"
        Me.txtRegKey2.Size = New System.Drawing.Size(83, 29)
        Me.txtRegKey2.TabIndex = 1
        Me.txtRegKey2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRegKey3
        '
        Me.txtRegKey3.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegKey3.Location = New System.Drawing.Point(185, 152)
        Me.txtRegKey3.MaxLength = 6
        Me.txtRegKey3.Name = "txtRegKey3"
        Me.txtRegKey3.Size = New System.Drawing.Size(82, 29)
        Me.txtRegKey3.TabIndex = 2
        Me.txtRegKey3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRegKey4
        '
        Me.txtRegKey4.Font = New System.Drawing.Font("Times New Roman", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegKey4.Location = New System.Drawing.Point(270, 151)
        Me.txtRegKey4.MaxLength = 6
        Me.txtRegKey4.Name = "txtRegKey4"
        Me.txtRegKey4.Size = New System.Drawing.Size(81, 29)
        Me.txtRegKey4.TabIndex = 3
        Me.txtRegKey4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'KeyRegistor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Beige
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(473, 192)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtRegKey4)
        Me.Controls.Add(Me.txtRegKey3)
        Me.Controls.Add(Me.txtRegKey2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdRegister)
        Me.Controls.Add(Me.txtRegKey1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblRegCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KeyRegistor"
        Me.Text = "Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblRegCode As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRegKey1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtRegKey2 As System.Windows.Forms.TextBox
    Friend WithEvents txtRegKey3 As System.Windows.Forms.TextBox
    Friend WithEvents txtRegKey4 As System.Windows.Forms.TextBox
End Class
