<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Login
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
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents txt_password As System.Windows.Forms.TextBox
    Friend WithEvents btn_login As System.Windows.Forms.Button
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Login))
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.txt_password = New System.Windows.Forms.TextBox()
        Me.btn_login = New System.Windows.Forms.Button()
        Me.btn_cancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_server_name = New System.Windows.Forms.TextBox()
        Me.Txt_user_name = New System.Windows.Forms.TextBox()
        Me.Cbox_login_save = New System.Windows.Forms.CheckBox()
        Me.Cbox_show_password = New System.Windows.Forms.CheckBox()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(167, 205)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(181, 72)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(220, 23)
        Me.UsernameLabel.TabIndex = 1
        Me.UsernameLabel.Text = "&User name"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(185, 125)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(220, 23)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "&Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_password
        '
        Me.txt_password.Location = New System.Drawing.Point(184, 151)
        Me.txt_password.Name = "txt_password"
        Me.txt_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_password.Size = New System.Drawing.Size(220, 20)
        Me.txt_password.TabIndex = 3
        '
        'btn_login
        '
        Me.btn_login.Location = New System.Drawing.Point(186, 200)
        Me.btn_login.Name = "btn_login"
        Me.btn_login.Size = New System.Drawing.Size(94, 23)
        Me.btn_login.TabIndex = 6
        Me.btn_login.Text = "&Login"
        '
        'btn_cancel
        '
        Me.btn_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_cancel.Location = New System.Drawing.Point(310, 200)
        Me.btn_cancel.Name = "btn_cancel"
        Me.btn_cancel.Size = New System.Drawing.Size(94, 23)
        Me.btn_cancel.TabIndex = 7
        Me.btn_cancel.Text = "&Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(184, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Server Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Txt_server_name
        '
        Me.Txt_server_name.Location = New System.Drawing.Point(183, 49)
        Me.Txt_server_name.Name = "Txt_server_name"
        Me.Txt_server_name.Size = New System.Drawing.Size(220, 20)
        Me.Txt_server_name.TabIndex = 1
        '
        'Txt_user_name
        '
        Me.Txt_user_name.Location = New System.Drawing.Point(183, 102)
        Me.Txt_user_name.Name = "Txt_user_name"
        Me.Txt_user_name.Size = New System.Drawing.Size(221, 20)
        Me.Txt_user_name.TabIndex = 2
        '
        'Cbox_login_save
        '
        Me.Cbox_login_save.AutoSize = True
        Me.Cbox_login_save.Location = New System.Drawing.Point(188, 177)
        Me.Cbox_login_save.Name = "Cbox_login_save"
        Me.Cbox_login_save.Size = New System.Drawing.Size(101, 17)
        Me.Cbox_login_save.TabIndex = 4
        Me.Cbox_login_save.Text = "Save Login Info"
        Me.Cbox_login_save.UseVisualStyleBackColor = True
        '
        'Cbox_show_password
        '
        Me.Cbox_show_password.AutoSize = True
        Me.Cbox_show_password.Location = New System.Drawing.Point(310, 177)
        Me.Cbox_show_password.Name = "Cbox_show_password"
        Me.Cbox_show_password.Size = New System.Drawing.Size(102, 17)
        Me.Cbox_show_password.TabIndex = 5
        Me.Cbox_show_password.Text = "Show Password"
        Me.Cbox_show_password.UseVisualStyleBackColor = True
        '
        'frm_Login
        '
        Me.AcceptButton = Me.btn_login
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_cancel
        Me.ClientSize = New System.Drawing.Size(495, 298)
        Me.Controls.Add(Me.Cbox_show_password)
        Me.Controls.Add(Me.Cbox_login_save)
        Me.Controls.Add(Me.Txt_user_name)
        Me.Controls.Add(Me.Txt_server_name)
        Me.Controls.Add(Me.btn_login)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_cancel)
        Me.Controls.Add(Me.txt_password)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Login"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EMFAC - HD Login"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Txt_server_name As System.Windows.Forms.TextBox
    Friend WithEvents Txt_user_name As System.Windows.Forms.TextBox
    Friend WithEvents Cbox_login_save As System.Windows.Forms.CheckBox
    Friend WithEvents Cbox_show_password As System.Windows.Forms.CheckBox

End Class
