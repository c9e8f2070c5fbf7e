<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_emfac_hd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_emfac_hd))
        Me.bw_running_er = New System.ComponentModel.BackgroundWorker()
        Me.Tab_input_data = New System.Windows.Forms.TabPage()
        Me.CB_table_list = New System.Windows.Forms.ComboBox()
        Me.Txt_records = New System.Windows.Forms.TextBox()
        Me.CK_table_records = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CB_records_limit = New System.Windows.Forms.ComboBox()
        Me.Btn_export_full_table = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_next_page = New System.Windows.Forms.Button()
        Me.Tab_run_model = New System.Windows.Forms.TabPage()
        Me.Ckbox_save2folder = New System.Windows.Forms.CheckBox()
        Me.CKbox_save2server = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CKbox_spd = New System.Windows.Forms.CheckBox()
        Me.CKbox_process = New System.Windows.Forms.CheckBox()
        Me.CKbox_my = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_emfac2007 = New System.Windows.Forms.RadioButton()
        Me.RB_emfac2011 = New System.Windows.Forms.RadioButton()
        Me.LBox_CY = New System.Windows.Forms.ListBox()
        Me.CKBox_all_cy = New System.Windows.Forms.CheckBox()
        Me.CKBox_Statewide = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LBox_gai = New System.Windows.Forms.ListBox()
        Me.Txt_folder_save = New System.Windows.Forms.TextBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.CKbox_annual = New System.Windows.Forms.CheckBox()
        Me.CKBox_winter = New System.Windows.Forms.CheckBox()
        Me.CKBox_summer = New System.Windows.Forms.CheckBox()
        Me.btn_run = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Tab_home = New System.Windows.Forms.TabPage()
        Me.Lbl_miderex = New System.Windows.Forms.LinkLabel()
        Me.Copyright = New System.Windows.Forms.Label()
        Me.Version = New System.Windows.Forms.Label()
        Me.Pic_miderex = New System.Windows.Forms.PictureBox()
        Me.ApplicationTitle = New System.Windows.Forms.Label()
        Me.Tab_emfac_hd = New System.Windows.Forms.TabControl()
        Me.Tab_output = New System.Windows.Forms.TabPage()
        Me.Btn_save_output = New System.Windows.Forms.Button()
        Me.LBox_CY_output = New System.Windows.Forms.ListBox()
        Me.CKBox_all_cy_output = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LBox_gai_output = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FBD_folder_save = New System.Windows.Forms.FolderBrowserDialog()
        Me.bw_vmt_ab2gai = New System.ComponentModel.BackgroundWorker()
        Me.bw_export_output = New System.ComponentModel.BackgroundWorker()
        Me.Tab_input_data.SuspendLayout()
        Me.Tab_run_model.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.Tab_home.SuspendLayout()
        CType(Me.Pic_miderex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab_emfac_hd.SuspendLayout()
        Me.Tab_output.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab_input_data
        '
        Me.Tab_input_data.Controls.Add(Me.CB_table_list)
        Me.Tab_input_data.Controls.Add(Me.Txt_records)
        Me.Tab_input_data.Controls.Add(Me.CK_table_records)
        Me.Tab_input_data.Controls.Add(Me.Label3)
        Me.Tab_input_data.Controls.Add(Me.CB_records_limit)
        Me.Tab_input_data.Controls.Add(Me.Btn_export_full_table)
        Me.Tab_input_data.Controls.Add(Me.Label4)
        Me.Tab_input_data.Controls.Add(Me.btn_next_page)
        Me.Tab_input_data.Location = New System.Drawing.Point(4, 27)
        Me.Tab_input_data.Name = "Tab_input_data"
        Me.Tab_input_data.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_input_data.Size = New System.Drawing.Size(655, 601)
        Me.Tab_input_data.TabIndex = 11
        Me.Tab_input_data.Text = "Input Data"
        Me.Tab_input_data.UseVisualStyleBackColor = True
        '
        'CB_table_list
        '
        Me.CB_table_list.FormattingEnabled = True
        Me.CB_table_list.Location = New System.Drawing.Point(254, 22)
        Me.CB_table_list.Name = "CB_table_list"
        Me.CB_table_list.Size = New System.Drawing.Size(353, 26)
        Me.CB_table_list.TabIndex = 63
        '
        'Txt_records
        '
        Me.Txt_records.Location = New System.Drawing.Point(254, 68)
        Me.Txt_records.Name = "Txt_records"
        Me.Txt_records.ReadOnly = True
        Me.Txt_records.Size = New System.Drawing.Size(353, 24)
        Me.Txt_records.TabIndex = 62
        '
        'CK_table_records
        '
        Me.CK_table_records.AutoSize = True
        Me.CK_table_records.Location = New System.Drawing.Point(22, 70)
        Me.CK_table_records.Name = "CK_table_records"
        Me.CK_table_records.Size = New System.Drawing.Size(168, 17)
        Me.CK_table_records.TabIndex = 60
        Me.CK_table_records.Text = "Number of records in the table"
        Me.CK_table_records.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 18)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "Data Table"
        '
        'CB_records_limit
        '
        Me.CB_records_limit.FormattingEnabled = True
        Me.CB_records_limit.Items.AddRange(New Object() {"10", "100", "1000", "10000", "100000", "1000000"})
        Me.CB_records_limit.Location = New System.Drawing.Point(254, 113)
        Me.CB_records_limit.Name = "CB_records_limit"
        Me.CB_records_limit.Size = New System.Drawing.Size(353, 26)
        Me.CB_records_limit.TabIndex = 19
        '
        'Btn_export_full_table
        '
        Me.Btn_export_full_table.Location = New System.Drawing.Point(254, 170)
        Me.Btn_export_full_table.Name = "Btn_export_full_table"
        Me.Btn_export_full_table.Size = New System.Drawing.Size(158, 30)
        Me.Btn_export_full_table.TabIndex = 56
        Me.Btn_export_full_table.Text = "Export Full Table"
        Me.Btn_export_full_table.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 113)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(194, 18)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Number of records per page"
        '
        'btn_next_page
        '
        Me.btn_next_page.Location = New System.Drawing.Point(21, 170)
        Me.btn_next_page.Name = "btn_next_page"
        Me.btn_next_page.Size = New System.Drawing.Size(143, 30)
        Me.btn_next_page.TabIndex = 55
        Me.btn_next_page.Text = "Next Page"
        Me.btn_next_page.UseVisualStyleBackColor = True
        '
        'Tab_run_model
        '
        Me.Tab_run_model.Controls.Add(Me.Ckbox_save2folder)
        Me.Tab_run_model.Controls.Add(Me.CKbox_save2server)
        Me.Tab_run_model.Controls.Add(Me.GroupBox2)
        Me.Tab_run_model.Controls.Add(Me.GroupBox1)
        Me.Tab_run_model.Controls.Add(Me.LBox_CY)
        Me.Tab_run_model.Controls.Add(Me.CKBox_all_cy)
        Me.Tab_run_model.Controls.Add(Me.CKBox_Statewide)
        Me.Tab_run_model.Controls.Add(Me.Label1)
        Me.Tab_run_model.Controls.Add(Me.LBox_gai)
        Me.Tab_run_model.Controls.Add(Me.Txt_folder_save)
        Me.Tab_run_model.Controls.Add(Me.GroupBox15)
        Me.Tab_run_model.Controls.Add(Me.btn_run)
        Me.Tab_run_model.Controls.Add(Me.Label2)
        Me.Tab_run_model.Location = New System.Drawing.Point(4, 27)
        Me.Tab_run_model.Name = "Tab_run_model"
        Me.Tab_run_model.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_run_model.Size = New System.Drawing.Size(655, 601)
        Me.Tab_run_model.TabIndex = 20
        Me.Tab_run_model.Text = "Run Model"
        Me.Tab_run_model.UseVisualStyleBackColor = True
        '
        'Ckbox_save2folder
        '
        Me.Ckbox_save2folder.AutoSize = True
        Me.Ckbox_save2folder.Location = New System.Drawing.Point(27, 456)
        Me.Ckbox_save2folder.Name = "Ckbox_save2folder"
        Me.Ckbox_save2folder.Size = New System.Drawing.Size(130, 17)
        Me.Ckbox_save2folder.TabIndex = 24
        Me.Ckbox_save2folder.Text = "Save outputs to folder"
        Me.Ckbox_save2folder.UseVisualStyleBackColor = True
        '
        'CKbox_save2server
        '
        Me.CKbox_save2server.AutoSize = True
        Me.CKbox_save2server.Location = New System.Drawing.Point(27, 494)
        Me.CKbox_save2server.Name = "CKbox_save2server"
        Me.CKbox_save2server.Size = New System.Drawing.Size(174, 17)
        Me.CKbox_save2server.TabIndex = 23
        Me.CKbox_save2server.Text = "Save outputs on MySQL server"
        Me.CKbox_save2server.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CKbox_spd)
        Me.GroupBox2.Controls.Add(Me.CKbox_process)
        Me.GroupBox2.Controls.Add(Me.CKbox_my)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 377)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(462, 59)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Summary Level"
        '
        'CKbox_spd
        '
        Me.CKbox_spd.AutoSize = True
        Me.CKbox_spd.Location = New System.Drawing.Point(208, 31)
        Me.CKbox_spd.Name = "CKbox_spd"
        Me.CKbox_spd.Size = New System.Drawing.Size(171, 17)
        Me.CKbox_spd.TabIndex = 43
        Me.CKbox_spd.Text = "Speed (running emissions only)"
        Me.CKbox_spd.UseVisualStyleBackColor = True
        '
        'CKbox_process
        '
        Me.CKbox_process.AutoSize = True
        Me.CKbox_process.Location = New System.Drawing.Point(8, 31)
        Me.CKbox_process.Name = "CKbox_process"
        Me.CKbox_process.Size = New System.Drawing.Size(64, 17)
        Me.CKbox_process.TabIndex = 42
        Me.CKbox_process.Text = "Process"
        Me.CKbox_process.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CKbox_process.UseVisualStyleBackColor = True
        '
        'CKbox_my
        '
        Me.CKbox_my.AutoSize = True
        Me.CKbox_my.Location = New System.Drawing.Point(100, 31)
        Me.CKbox_my.Name = "CKbox_my"
        Me.CKbox_my.Size = New System.Drawing.Size(80, 17)
        Me.CKbox_my.TabIndex = 40
        Me.CKbox_my.Text = "Model Year"
        Me.CKbox_my.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_emfac2007)
        Me.GroupBox1.Controls.Add(Me.RB_emfac2011)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 292)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(462, 63)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Category Summary"
        '
        'RB_emfac2007
        '
        Me.RB_emfac2007.AutoSize = True
        Me.RB_emfac2007.Location = New System.Drawing.Point(261, 23)
        Me.RB_emfac2007.Name = "RB_emfac2007"
        Me.RB_emfac2007.Size = New System.Drawing.Size(85, 17)
        Me.RB_emfac2007.TabIndex = 1
        Me.RB_emfac2007.TabStop = True
        Me.RB_emfac2007.Text = "EMFAC2007"
        Me.RB_emfac2007.UseVisualStyleBackColor = True
        '
        'RB_emfac2011
        '
        Me.RB_emfac2011.AutoSize = True
        Me.RB_emfac2011.Location = New System.Drawing.Point(21, 23)
        Me.RB_emfac2011.Name = "RB_emfac2011"
        Me.RB_emfac2011.Size = New System.Drawing.Size(85, 17)
        Me.RB_emfac2011.TabIndex = 0
        Me.RB_emfac2011.TabStop = True
        Me.RB_emfac2011.Text = "EMFAC2011"
        Me.RB_emfac2011.UseVisualStyleBackColor = True
        '
        'LBox_CY
        '
        Me.LBox_CY.FormattingEnabled = True
        Me.LBox_CY.ItemHeight = 18
        Me.LBox_CY.Location = New System.Drawing.Point(280, 40)
        Me.LBox_CY.Name = "LBox_CY"
        Me.LBox_CY.Size = New System.Drawing.Size(209, 130)
        Me.LBox_CY.TabIndex = 19
        '
        'CKBox_all_cy
        '
        Me.CKBox_all_cy.AutoSize = True
        Me.CKBox_all_cy.Location = New System.Drawing.Point(280, 184)
        Me.CKBox_all_cy.Name = "CKBox_all_cy"
        Me.CKBox_all_cy.Size = New System.Drawing.Size(145, 17)
        Me.CKBox_all_cy.TabIndex = 18
        Me.CKBox_all_cy.Text = "Select All Calendar Years"
        Me.CKBox_all_cy.UseVisualStyleBackColor = True
        '
        'CKBox_Statewide
        '
        Me.CKBox_Statewide.AutoSize = True
        Me.CKBox_Statewide.Location = New System.Drawing.Point(23, 184)
        Me.CKBox_Statewide.Name = "CKBox_Statewide"
        Me.CKBox_Statewide.Size = New System.Drawing.Size(158, 17)
        Me.CKBox_Statewide.TabIndex = 17
        Me.CKBox_Statewide.Text = "Select All Geographic Areas"
        Me.CKBox_Statewide.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(278, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Calendar Year"
        '
        'LBox_gai
        '
        Me.LBox_gai.FormattingEnabled = True
        Me.LBox_gai.HorizontalScrollbar = True
        Me.LBox_gai.ItemHeight = 18
        Me.LBox_gai.Location = New System.Drawing.Point(24, 40)
        Me.LBox_gai.Name = "LBox_gai"
        Me.LBox_gai.Size = New System.Drawing.Size(222, 130)
        Me.LBox_gai.TabIndex = 15
        '
        'Txt_folder_save
        '
        Me.Txt_folder_save.Enabled = False
        Me.Txt_folder_save.Location = New System.Drawing.Point(204, 454)
        Me.Txt_folder_save.Name = "Txt_folder_save"
        Me.Txt_folder_save.Size = New System.Drawing.Size(285, 24)
        Me.Txt_folder_save.TabIndex = 5
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.CKbox_annual)
        Me.GroupBox15.Controls.Add(Me.CKBox_winter)
        Me.GroupBox15.Controls.Add(Me.CKBox_summer)
        Me.GroupBox15.Location = New System.Drawing.Point(27, 212)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(462, 55)
        Me.GroupBox15.TabIndex = 4
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Season"
        '
        'CKbox_annual
        '
        Me.CKbox_annual.AutoSize = True
        Me.CKbox_annual.Location = New System.Drawing.Point(14, 23)
        Me.CKbox_annual.Name = "CKbox_annual"
        Me.CKbox_annual.Size = New System.Drawing.Size(59, 17)
        Me.CKbox_annual.TabIndex = 39
        Me.CKbox_annual.Text = "Annual"
        Me.CKbox_annual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CKbox_annual.UseVisualStyleBackColor = True
        '
        'CKBox_winter
        '
        Me.CKBox_winter.AutoSize = True
        Me.CKBox_winter.Location = New System.Drawing.Point(295, 27)
        Me.CKBox_winter.Name = "CKBox_winter"
        Me.CKBox_winter.Size = New System.Drawing.Size(57, 17)
        Me.CKBox_winter.TabIndex = 38
        Me.CKBox_winter.Text = "Winter"
        Me.CKBox_winter.UseVisualStyleBackColor = True
        '
        'CKBox_summer
        '
        Me.CKBox_summer.AutoSize = True
        Me.CKBox_summer.Location = New System.Drawing.Point(155, 23)
        Me.CKBox_summer.Name = "CKBox_summer"
        Me.CKBox_summer.Size = New System.Drawing.Size(64, 17)
        Me.CKBox_summer.TabIndex = 37
        Me.CKBox_summer.Text = "Summer"
        Me.CKBox_summer.UseVisualStyleBackColor = True
        '
        'btn_run
        '
        Me.btn_run.Location = New System.Drawing.Point(172, 538)
        Me.btn_run.Name = "btn_run"
        Me.btn_run.Size = New System.Drawing.Size(201, 34)
        Me.btn_run.TabIndex = 3
        Me.btn_run.Text = "Run"
        Me.btn_run.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 18)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Region"
        '
        'Tab_home
        '
        Me.Tab_home.Controls.Add(Me.Lbl_miderex)
        Me.Tab_home.Controls.Add(Me.Copyright)
        Me.Tab_home.Controls.Add(Me.Version)
        Me.Tab_home.Controls.Add(Me.Pic_miderex)
        Me.Tab_home.Controls.Add(Me.ApplicationTitle)
        Me.Tab_home.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tab_home.Location = New System.Drawing.Point(4, 27)
        Me.Tab_home.Name = "Tab_home"
        Me.Tab_home.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_home.Size = New System.Drawing.Size(655, 601)
        Me.Tab_home.TabIndex = 17
        Me.Tab_home.Text = "Homepage"
        Me.Tab_home.UseVisualStyleBackColor = True
        '
        'Lbl_miderex
        '
        Me.Lbl_miderex.AutoSize = True
        Me.Lbl_miderex.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_miderex.ForeColor = System.Drawing.Color.Black
        Me.Lbl_miderex.Location = New System.Drawing.Point(185, 430)
        Me.Lbl_miderex.Name = "Lbl_miderex"
        Me.Lbl_miderex.Size = New System.Drawing.Size(264, 16)
        Me.Lbl_miderex.TabIndex = 7
        Me.Lbl_miderex.TabStop = True
        Me.Lbl_miderex.Text = "Northbay Emissions Agency Homepage"
        '
        'Copyright
        '
        Me.Copyright.BackColor = System.Drawing.Color.Transparent
        Me.Copyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Copyright.Location = New System.Drawing.Point(258, 260)
        Me.Copyright.Name = "Copyright"
        Me.Copyright.Size = New System.Drawing.Size(241, 24)
        Me.Copyright.TabIndex = 6
        Me.Copyright.Text = "Copyright"
        '
        'Version
        '
        Me.Version.BackColor = System.Drawing.Color.Transparent
        Me.Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Version.Location = New System.Drawing.Point(258, 236)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(171, 24)
        Me.Version.TabIndex = 5
        Me.Version.Text = "Version {0}.{1:00}"
        '
        'Pic_miderex
        '
        Me.Pic_miderex.Image = My.Resources.Resources.Arblogow
        Me.Pic_miderex.Location = New System.Drawing.Point(148, 341)
        Me.Pic_miderex.Name = "Pic_miderex"
        Me.Pic_miderex.Size = New System.Drawing.Size(313, 53)
        Me.Pic_miderex.TabIndex = 4
        Me.Pic_miderex.TabStop = False
        '
        'ApplicationTitle
        '
        Me.ApplicationTitle.AutoSize = True
        Me.ApplicationTitle.BackColor = System.Drawing.Color.Transparent
        Me.ApplicationTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplicationTitle.ForeColor = System.Drawing.Color.Blue
        Me.ApplicationTitle.Location = New System.Drawing.Point(161, 157)
        Me.ApplicationTitle.Name = "ApplicationTitle"
        Me.ApplicationTitle.Size = New System.Drawing.Size(364, 31)
        Me.ApplicationTitle.TabIndex = 3
        Me.ApplicationTitle.Text = " EMFAC2011 - Heavy Duty"
        Me.ApplicationTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Tab_emfac_hd
        '
        Me.Tab_emfac_hd.Controls.Add(Me.Tab_home)
        Me.Tab_emfac_hd.Controls.Add(Me.Tab_run_model)
        Me.Tab_emfac_hd.Controls.Add(Me.Tab_input_data)
        Me.Tab_emfac_hd.Controls.Add(Me.Tab_output)
        Me.Tab_emfac_hd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tab_emfac_hd.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tab_emfac_hd.Location = New System.Drawing.Point(0, 0)
        Me.Tab_emfac_hd.Name = "Tab_emfac_hd"
        Me.Tab_emfac_hd.SelectedIndex = 0
        Me.Tab_emfac_hd.Size = New System.Drawing.Size(663, 632)
        Me.Tab_emfac_hd.TabIndex = 1
        '
        'Tab_output
        '
        Me.Tab_output.Controls.Add(Me.Btn_save_output)
        Me.Tab_output.Controls.Add(Me.LBox_CY_output)
        Me.Tab_output.Controls.Add(Me.CKBox_all_cy_output)
        Me.Tab_output.Controls.Add(Me.Label5)
        Me.Tab_output.Controls.Add(Me.LBox_gai_output)
        Me.Tab_output.Controls.Add(Me.Label6)
        Me.Tab_output.Location = New System.Drawing.Point(4, 27)
        Me.Tab_output.Name = "Tab_output"
        Me.Tab_output.Padding = New System.Windows.Forms.Padding(3)
        Me.Tab_output.Size = New System.Drawing.Size(655, 601)
        Me.Tab_output.TabIndex = 21
        Me.Tab_output.Text = "Output"
        Me.Tab_output.UseVisualStyleBackColor = True
        '
        'Btn_save_output
        '
        Me.Btn_save_output.Location = New System.Drawing.Point(183, 284)
        Me.Btn_save_output.Name = "Btn_save_output"
        Me.Btn_save_output.Size = New System.Drawing.Size(209, 30)
        Me.Btn_save_output.TabIndex = 57
        Me.Btn_save_output.Text = "Save output to..."
        Me.Btn_save_output.UseVisualStyleBackColor = True
        '
        'LBox_CY_output
        '
        Me.LBox_CY_output.FormattingEnabled = True
        Me.LBox_CY_output.ItemHeight = 18
        Me.LBox_CY_output.Location = New System.Drawing.Point(295, 81)
        Me.LBox_CY_output.Name = "LBox_CY_output"
        Me.LBox_CY_output.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LBox_CY_output.Size = New System.Drawing.Size(209, 130)
        Me.LBox_CY_output.TabIndex = 25
        '
        'CKBox_all_cy_output
        '
        Me.CKBox_all_cy_output.AutoSize = True
        Me.CKBox_all_cy_output.Location = New System.Drawing.Point(295, 225)
        Me.CKBox_all_cy_output.Name = "CKBox_all_cy_output"
        Me.CKBox_all_cy_output.Size = New System.Drawing.Size(192, 22)
        Me.CKBox_all_cy_output.TabIndex = 24
        Me.CKBox_all_cy_output.Text = "Select All Calendar Years"
        Me.CKBox_all_cy_output.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(293, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(162, 18)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Calendar Year Available"
        '
        'LBox_gai_output
        '
        Me.LBox_gai_output.FormattingEnabled = True
        Me.LBox_gai_output.HorizontalScrollbar = True
        Me.LBox_gai_output.ItemHeight = 18
        Me.LBox_gai_output.Location = New System.Drawing.Point(39, 81)
        Me.LBox_gai_output.Name = "LBox_gai_output"
        Me.LBox_gai_output.Size = New System.Drawing.Size(222, 130)
        Me.LBox_gai_output.TabIndex = 21
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(35, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 18)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Regions Available"
        '
        'Frm_emfac_hd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 632)
        Me.Controls.Add(Me.Tab_emfac_hd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_emfac_hd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EMFAC2011 - HD"
        Me.Tab_input_data.ResumeLayout(False)
        Me.Tab_input_data.PerformLayout()
        Me.Tab_run_model.ResumeLayout(False)
        Me.Tab_run_model.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.Tab_home.ResumeLayout(False)
        Me.Tab_home.PerformLayout()
        CType(Me.Pic_miderex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab_emfac_hd.ResumeLayout(False)
        Me.Tab_output.ResumeLayout(False)
        Me.Tab_output.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bw_running_er As System.ComponentModel.BackgroundWorker
    Friend WithEvents Tab_input_data As System.Windows.Forms.TabPage
    Friend WithEvents Btn_export_full_table As System.Windows.Forms.Button
    Friend WithEvents btn_next_page As System.Windows.Forms.Button
    Friend WithEvents CB_records_limit As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tab_run_model As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents CKbox_annual As System.Windows.Forms.CheckBox
    Friend WithEvents CKBox_winter As System.Windows.Forms.CheckBox
    Friend WithEvents CKBox_summer As System.Windows.Forms.CheckBox
    Friend WithEvents btn_run As System.Windows.Forms.Button
    Friend WithEvents LBox_gai As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Tab_home As System.Windows.Forms.TabPage
    Friend WithEvents Lbl_miderex As System.Windows.Forms.LinkLabel
    Friend WithEvents Copyright As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents Pic_miderex As System.Windows.Forms.PictureBox
    Friend WithEvents ApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents Tab_emfac_hd As System.Windows.Forms.TabControl
    Friend WithEvents Txt_records As System.Windows.Forms.TextBox
    Friend WithEvents CK_table_records As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FBD_folder_save As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Txt_folder_save As System.Windows.Forms.TextBox
    Friend WithEvents LBox_CY As System.Windows.Forms.ListBox
    Friend WithEvents CKBox_all_cy As System.Windows.Forms.CheckBox
    Friend WithEvents CKBox_Statewide As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_emfac2007 As System.Windows.Forms.RadioButton
    Friend WithEvents RB_emfac2011 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CKbox_process As System.Windows.Forms.CheckBox
    Friend WithEvents CKbox_my As System.Windows.Forms.CheckBox
    Friend WithEvents bw_vmt_ab2gai As System.ComponentModel.BackgroundWorker
    Friend WithEvents CKbox_spd As System.Windows.Forms.CheckBox
    Friend WithEvents Ckbox_save2folder As System.Windows.Forms.CheckBox
    Friend WithEvents CKbox_save2server As System.Windows.Forms.CheckBox
    Friend WithEvents CB_table_list As System.Windows.Forms.ComboBox
    Friend WithEvents Tab_output As System.Windows.Forms.TabPage
    Friend WithEvents Btn_save_output As System.Windows.Forms.Button
    Friend WithEvents LBox_CY_output As System.Windows.Forms.ListBox
    Friend WithEvents CKBox_all_cy_output As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LBox_gai_output As System.Windows.Forms.ListBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents bw_export_output As System.ComponentModel.BackgroundWorker

End Class
