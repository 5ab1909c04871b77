<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Register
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblComputerId = New System.Windows.Forms.Label()
        Me.TxtLicense = New System.Windows.Forms.TextBox()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.bnGetLicense = New System.Windows.Forms.Button()
        Me.txtFullname = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Computer ID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(76, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "License"
        '
        'lblComputerId
        '
        Me.lblComputerId.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblComputerId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblComputerId.Location = New System.Drawing.Point(115, 18)
        Me.lblComputerId.Name = "lblComputerId"
        Me.lblComputerId.Size = New System.Drawing.Size(555, 21)
        Me.lblComputerId.TabIndex = 2
        Me.lblComputerId.Text = "12345678"
        Me.lblComputerId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtLicense
        '
        Me.TxtLicense.Location = New System.Drawing.Point(115, 80)
        Me.TxtLicense.MaxLength = 512
        Me.TxtLicense.Name = "TxtLicense"
        Me.TxtLicense.Size = New System.Drawing.Size(555, 20)
        Me.TxtLicense.TabIndex = 11
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(358, 115)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(104, 29)
        Me.btnRegister.TabIndex = 12
        Me.btnRegister.Text = "Register"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(399, 49)
        Me.txtEmail.MaxLength = 96
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(271, 20)
        Me.txtEmail.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(359, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Email"
        '
        'bnGetLicense
        '
        Me.bnGetLicense.Location = New System.Drawing.Point(241, 115)
        Me.bnGetLicense.Name = "bnGetLicense"
        Me.bnGetLicense.Size = New System.Drawing.Size(104, 29)
        Me.bnGetLicense.TabIndex = 14
        Me.bnGetLicense.Text = "Get License"
        Me.bnGetLicense.UseVisualStyleBackColor = True
        '
        'txtFullname
        '
        Me.txtFullname.Location = New System.Drawing.Point(116, 49)
        Me.txtFullname.MaxLength = 128
        Me.txtFullname.Name = "txtFullname"
        Me.txtFullname.Size = New System.Drawing.Size(229, 20)
        Me.txtFullname.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(60, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Fullname"
        '
        'lblLicense
        '
        Me.lblLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicense.Location = New System.Drawing.Point(-3, 147)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(703, 30)
        Me.lblLicense.TabIndex = 15
        Me.lblLicense.Visible = False
        '
        'Register
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(697, 169)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.txtFullname)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.bnGetLicense)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.TxtLicense)
        Me.Controls.Add(Me.lblComputerId)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Register"
        Me.Text = " Register"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblComputerId As Label
    Friend WithEvents TxtLicense As TextBox
    Friend WithEvents btnRegister As Button
    Friend WithEvents txtEmail As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents bnGetLicense As Button
    Friend WithEvents txtFullname As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lblLicense As Label
End Class
