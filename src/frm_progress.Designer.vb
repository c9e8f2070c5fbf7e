<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_progress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_progress))
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Lbl_progress = New System.Windows.Forms.Label()
        Me.Btn_close = New System.Windows.Forms.Button()
        Me.lbl_step_progress = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(74, 99)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(410, 25)
        Me.ProgressBar.TabIndex = 0
        Me.ProgressBar.UseWaitCursor = True
        '
        'Lbl_progress
        '
        Me.Lbl_progress.AutoSize = True
        Me.Lbl_progress.Location = New System.Drawing.Point(71, 64)
        Me.Lbl_progress.Name = "Lbl_progress"
        Me.Lbl_progress.Size = New System.Drawing.Size(39, 13)
        Me.Lbl_progress.TabIndex = 1
        Me.Lbl_progress.Text = "Label1"
        '
        'Btn_close
        '
        Me.Btn_close.Location = New System.Drawing.Point(520, 99)
        Me.Btn_close.Name = "Btn_close"
        Me.Btn_close.Size = New System.Drawing.Size(90, 32)
        Me.Btn_close.TabIndex = 2
        Me.Btn_close.Text = "Close"
        Me.Btn_close.UseVisualStyleBackColor = True
        '
        'lbl_step_progress
        '
        Me.lbl_step_progress.AutoSize = True
        Me.lbl_step_progress.Location = New System.Drawing.Point(71, 24)
        Me.lbl_step_progress.Name = "lbl_step_progress"
        Me.lbl_step_progress.Size = New System.Drawing.Size(39, 13)
        Me.lbl_step_progress.TabIndex = 3
        Me.lbl_step_progress.Text = "Label1"
        '
        'frm_progress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 180)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_step_progress)
        Me.Controls.Add(Me.Btn_close)
        Me.Controls.Add(Me.Lbl_progress)
        Me.Controls.Add(Me.ProgressBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_progress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "progress"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Lbl_progress As System.Windows.Forms.Label
    Friend WithEvents Btn_close As System.Windows.Forms.Button
    Friend WithEvents lbl_step_progress As System.Windows.Forms.Label
End Class
