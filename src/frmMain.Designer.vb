Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.staStatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FirstRunWizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterRegistrationCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AdministratorLoginToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tabHome = New System.Windows.Forms.TabPage
        Me.txtHome_description = New System.Windows.Forms.TextBox
        Me.lblHome_brought = New System.Windows.Forms.Label
        Me.lblHome_OBTELIO = New System.Windows.Forms.Label
        Me.picHome_OBTELIO = New System.Windows.Forms.PictureBox
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.tabFinPlan = New System.Windows.Forms.TabPage
        Me.grpFp_recommendations = New System.Windows.Forms.GroupBox
        Me.txtFp_recommendations = New System.Windows.Forms.TextBox
        Me.btnFp_start = New System.Windows.Forms.Button
        Me.btnFp_new_fp = New System.Windows.Forms.Button
        Me.lblFP_bank_account = New System.Windows.Forms.Label
        Me.cboFP_bank_accounts = New System.Windows.Forms.ComboBox
        Me.cboFp_week_ending = New System.Windows.Forms.ComboBox
        Me.grpFp = New System.Windows.Forms.GroupBox
        Me.BindingNavigator_FP = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigator_FP_AddNewItem = New System.Windows.Forms.ToolStripButton
        Me.FinancierFplineBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.OBTELIO_memoryDataSet = New Financier.OBTELIO_memoryDataSet
        Me.BindingNavigator_FP_CountItem = New System.Windows.Forms.ToolStripLabel
        Me.BindingNavigator_FP_DeleteItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_FP_MoveFirstItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_FP_MovePreviousItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_FP_Separator3 = New System.Windows.Forms.ToolStripSeparator
        Me.BindingNavigator_FP_PositionItem = New System.Windows.Forms.ToolStripTextBox
        Me.BindingNavigator_FP_Separator4 = New System.Windows.Forms.ToolStripSeparator
        Me.BindingNavigator_FP_MoveNextItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_FP_MoveLastItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_FP_Separator5 = New System.Windows.Forms.ToolStripSeparator
        Me.dgvFP = New System.Windows.Forms.DataGridView
        Me.FP_IdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_Item_DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_FPIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_CreditorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_DescriptionDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_PaymentTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.FP_Fp1amountDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_AmountDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FP_NoteDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblFp_activation_status = New System.Windows.Forms.Label
        Me.btnFp_cancel = New System.Windows.Forms.Button
        Me.lblFp_save_status = New System.Windows.Forms.Label
        Me.btnFp_activate = New System.Windows.Forms.Button
        Me.btnFp_save = New System.Windows.Forms.Button
        Me.lblFP_lines = New System.Windows.Forms.Label
        Me.lblFp_bank_account_balance = New System.Windows.Forms.Label
        Me.txtFp_bank_account_balance = New System.Windows.Forms.TextBox
        Me.txtFp_remainder_value = New System.Windows.Forms.TextBox
        Me.txtFp_total_value = New System.Windows.Forms.TextBox
        Me.lblFp_remainder = New System.Windows.Forms.Label
        Me.lblFp_total = New System.Windows.Forms.Label
        Me.lblFp_accpay = New System.Windows.Forms.Label
        Me.lblFp_income = New System.Windows.Forms.Label
        Me.lblFp_accrec = New System.Windows.Forms.Label
        Me.txtFp_income = New System.Windows.Forms.TextBox
        Me.txtFp_accpay = New System.Windows.Forms.TextBox
        Me.txtFp_accrec = New System.Windows.Forms.TextBox
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape4 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.lblFP_Choose_existing = New System.Windows.Forms.Label
        Me.DateTimePicker_FP = New System.Windows.Forms.DateTimePicker
        Me.tabSas = New System.Windows.Forms.TabPage
        Me.grpSas_bas = New System.Windows.Forms.GroupBox
        Me.btnSas_edit_bank_account_name = New System.Windows.Forms.Button
        Me.txtSas_bank_account_balance = New System.Windows.Forms.TextBox
        Me.cboSas_bank_accounts = New System.Windows.Forms.ComboBox
        Me.lblSas_updated = New System.Windows.Forms.Label
        Me.grpSas = New System.Windows.Forms.GroupBox
        Me.btnSas_save = New System.Windows.Forms.Button
        Me.BindingNavigator_Sas = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigator_Sas_AddNewItem = New System.Windows.Forms.ToolStripButton
        Me.FinancierSetasideBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingNavigator_Sas_CountItem = New System.Windows.Forms.ToolStripLabel
        Me.BindingNavigator_Sas_DeleteItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_Sas_MoveFirstItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_Sas_MovePreviousItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_Sas_Separator = New System.Windows.Forms.ToolStripSeparator
        Me.BindingNavigator_Sas_PositionItem = New System.Windows.Forms.ToolStripTextBox
        Me.BindingNavigator_Sas_Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BindingNavigator_Sas_MoveNextItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_Sas_MoveLastItem = New System.Windows.Forms.ToolStripButton
        Me.BindingNavigator_Sas_Separator2 = New System.Windows.Forms.ToolStripSeparator
        Me.dgvSas = New System.Windows.Forms.DataGridView
        Me.Sas_IdDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_Bank_accountIdDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_AmountDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_NoteDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_UpdatedDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Sas_ReserveDataGridViewColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.btnSas_cancel = New System.Windows.Forms.Button
        Me.tabControl_main = New System.Windows.Forms.TabControl
        Me.tabAbout = New System.Windows.Forms.TabPage
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.TableLayoutPanelAbout = New System.Windows.Forms.TableLayoutPanel
        Me.txtAbout_OBTELIO_description = New System.Windows.Forms.TextBox
        Me.lblAbout_support_web_page_link = New System.Windows.Forms.LinkLabel
        Me.lblAbout_email_support_link = New System.Windows.Forms.LinkLabel
        Me.txtAbout_copyright = New System.Windows.Forms.TextBox
        Me.btnAbout_okay = New System.Windows.Forms.Button
        Me.lblAbout_version = New System.Windows.Forms.Label
        Me.lblAbout_product_name = New System.Windows.Forms.Label
        Me.txtAbout_description = New System.Windows.Forms.TextBox
        Me.lblAbout_web_link = New System.Windows.Forms.LinkLabel
        Me.tabDiagnostic = New System.Windows.Forms.TabPage
        Me.lblDiagnostic_last_checked = New System.Windows.Forms.Label
        Me.lblDiagnostic_memory_check = New System.Windows.Forms.Label
        Me.lblDiagnostic_first_run = New System.Windows.Forms.Label
        Me.lblDiagnostic_env_dump = New System.Windows.Forms.Label
        Me.grpDiagnostic = New System.Windows.Forms.GroupBox
        Me.lblDiagnostic_run_count = New System.Windows.Forms.Label
        Me.chkDiagnostic_testing_machine = New System.Windows.Forms.CheckBox
        Me.chkDiagnostic_development_machine = New System.Windows.Forms.CheckBox
        Me.lblDiagnostic_results = New System.Windows.Forms.Label
        Me.txtDiagnostic_result = New System.Windows.Forms.TextBox
        Me.btnDiagnostic_clear_results = New System.Windows.Forms.Button
        Me.lblDiagnostic_actions = New System.Windows.Forms.Label
        Me.btnDiagnostic_check_all = New System.Windows.Forms.Button
        Me.btnDiagnostic_check_memory_structure = New System.Windows.Forms.Button
        Me.btnDiagnostic_first_run = New System.Windows.Forms.Button
        Me.btnDiagnostic_environment_dump = New System.Windows.Forms.Button
        Me.tabPassword = New System.Windows.Forms.TabPage
        Me.btnPw_cancel = New System.Windows.Forms.Button
        Me.btnPw_okay = New System.Windows.Forms.Button
        Me.txtPw_password = New System.Windows.Forms.TextBox
        Me.txtPw_username = New System.Windows.Forms.TextBox
        Me.lblPw_password = New System.Windows.Forms.Label
        Me.lblPw_username = New System.Windows.Forms.Label
        Me.lblPw_heading = New System.Windows.Forms.Label
        Me.tabSettings = New System.Windows.Forms.TabPage
        Me.btnSettings_repeat_last_announcement = New System.Windows.Forms.Button
        Me.grpSettings_registration_status = New System.Windows.Forms.GroupBox
        Me.lblSettings_registration_status = New System.Windows.Forms.Label
        Me.btnSettings_request_registration = New System.Windows.Forms.Button
        Me.btnSettings_enter_registration_code = New System.Windows.Forms.Button
        Me.btnSettings_cancel = New System.Windows.Forms.Button
        Me.btnSettings_okay = New System.Windows.Forms.Button
        Me.grpSettings_personal = New System.Windows.Forms.GroupBox
        Me.txtSettings_personal = New System.Windows.Forms.TextBox
        Me.rdoSettings_small_business = New System.Windows.Forms.RadioButton
        Me.rdoSettings_personal = New System.Windows.Forms.RadioButton
        Me.grpSettings_country = New System.Windows.Forms.GroupBox
        Me.lblSettings_system_date_format_value = New System.Windows.Forms.Label
        Me.lblSettings_system_date_format = New System.Windows.Forms.Label
        Me.lblSettings_system_country_value = New System.Windows.Forms.Label
        Me.txtSettings_currency_format = New System.Windows.Forms.TextBox
        Me.txtSettings_currency_symbol = New System.Windows.Forms.TextBox
        Me.lblSettings_currency_format = New System.Windows.Forms.Label
        Me.lblSettings_currency_symbol = New System.Windows.Forms.Label
        Me.lblSettings_system_country = New System.Windows.Forms.Label
        Me.grpSettings_new_fp_copy_previous = New System.Windows.Forms.GroupBox
        Me.rdoSettings_new_fp_copy_from_previous = New System.Windows.Forms.RadioButton
        Me.rdoSettings_new_fp_from_blank = New System.Windows.Forms.RadioButton
        Me.grpSettings_speech_level = New System.Windows.Forms.GroupBox
        Me.scrolSettings_speech = New System.Windows.Forms.HScrollBar
        Me.lblSettings_speech_level_result = New System.Windows.Forms.Label
        Me.grpSettings_start_home = New System.Windows.Forms.GroupBox
        Me.rdoSettings_start_last_tab = New System.Windows.Forms.RadioButton
        Me.rdoSettings_start_home_tab = New System.Windows.Forms.RadioButton
        Me.grpSettings_error_reporting = New System.Windows.Forms.GroupBox
        Me.chkSettings_error_reporting = New System.Windows.Forms.CheckBox
        Me.btnSettings_diagnostic = New System.Windows.Forms.Button
        Me.btnSettings_update_me = New System.Windows.Forms.Button
        Me.btnSettings_first_run_wizard = New System.Windows.Forms.Button
        Me.txtSettings_first_name = New System.Windows.Forms.TextBox
        Me.lblSettings_first_name = New System.Windows.Forms.Label
        Me.chkSettings_min_sys_tray = New System.Windows.Forms.CheckBox
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape5 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.tabSystem_information = New System.Windows.Forms.TabPage
        Me.tabSystem_information_split_container = New System.Windows.Forms.SplitContainer
        Me.txtSystem_information_environment_dump = New System.Windows.Forms.TextBox
        Me.lstvSystem_information = New System.Windows.Forms.ListView
        Me.colProperty = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.txtFRW = New System.Windows.Forms.TextBox
        Me.btnFirst_run_back = New System.Windows.Forms.Button
        Me.btnFirst_run_cancel = New System.Windows.Forms.Button
        Me.btnFirst_run_next = New System.Windows.Forms.Button
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.grpCon_help = New System.Windows.Forms.GroupBox
        Me.txtCon_help = New System.Windows.Forms.TextBox
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Financier_SetasideTableAdapter = New Financier.OBTELIO_memoryDataSetTableAdapters.Financier_SetasideTableAdapter
        Me.Financier_Fp_lineTableAdapter = New Financier.OBTELIO_memoryDataSetTableAdapters.Financier_Fp_lineTableAdapter
        Me.top_split_container = New System.Windows.Forms.SplitContainer
        Me.tabControl_top = New System.Windows.Forms.TabControl
        Me.tabDialogue = New System.Windows.Forms.TabPage
        Me.Top_dialogue_groupbox = New System.Windows.Forms.GroupBox
        Me.Top_dialogue_cancel_button = New System.Windows.Forms.Button
        Me.Top_dialogue_okay_button = New System.Windows.Forms.Button
        Me.Top_dialogue_txtPrompt = New System.Windows.Forms.TextBox
        Me.Top_dialogue_PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Top_dialogue_txtResponse = New System.Windows.Forms.TextBox
        Me.Top_dialogue_cboResponse = New System.Windows.Forms.ComboBox
        Me.tabFirst_run_wizard = New System.Windows.Forms.TabPage
        Me.grpFRW = New System.Windows.Forms.GroupBox
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.frmMain_splitcontainer = New System.Windows.Forms.SplitContainer
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.staStatusStrip1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.tabHome.SuspendLayout()
        CType(Me.picHome_OBTELIO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFinPlan.SuspendLayout()
        Me.grpFp_recommendations.SuspendLayout()
        Me.grpFp.SuspendLayout()
        CType(Me.BindingNavigator_FP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigator_FP.SuspendLayout()
        CType(Me.FinancierFplineBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OBTELIO_memoryDataSet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSas.SuspendLayout()
        Me.grpSas_bas.SuspendLayout()
        Me.grpSas.SuspendLayout()
        CType(Me.BindingNavigator_Sas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigator_Sas.SuspendLayout()
        CType(Me.FinancierSetasideBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControl_main.SuspendLayout()
        Me.tabAbout.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelAbout.SuspendLayout()
        Me.tabDiagnostic.SuspendLayout()
        Me.grpDiagnostic.SuspendLayout()
        Me.tabPassword.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.grpSettings_registration_status.SuspendLayout()
        Me.grpSettings_personal.SuspendLayout()
        Me.grpSettings_country.SuspendLayout()
        Me.grpSettings_new_fp_copy_previous.SuspendLayout()
        Me.grpSettings_speech_level.SuspendLayout()
        Me.grpSettings_start_home.SuspendLayout()
        Me.grpSettings_error_reporting.SuspendLayout()
        Me.tabSystem_information.SuspendLayout()
        CType(Me.tabSystem_information_split_container, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSystem_information_split_container.Panel1.SuspendLayout()
        Me.tabSystem_information_split_container.Panel2.SuspendLayout()
        Me.tabSystem_information_split_container.SuspendLayout()
        Me.grpCon_help.SuspendLayout()
        CType(Me.top_split_container, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.top_split_container.Panel1.SuspendLayout()
        Me.top_split_container.Panel2.SuspendLayout()
        Me.top_split_container.SuspendLayout()
        Me.tabControl_top.SuspendLayout()
        Me.tabDialogue.SuspendLayout()
        Me.Top_dialogue_groupbox.SuspendLayout()
        CType(Me.Top_dialogue_PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFirst_run_wizard.SuspendLayout()
        Me.grpFRW.SuspendLayout()
        CType(Me.frmMain_splitcontainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmMain_splitcontainer.Panel1.SuspendLayout()
        Me.frmMain_splitcontainer.Panel2.SuspendLayout()
        Me.frmMain_splitcontainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'staStatusStrip1
        '
        Me.staStatusStrip1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.staStatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.staStatusStrip1.Location = New System.Drawing.Point(0, 699)
        Me.staStatusStrip1.Name = "staStatusStrip1"
        Me.staStatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 18, 0)
        Me.staStatusStrip1.Size = New System.Drawing.Size(1244, 22)
        Me.staStatusStrip1.TabIndex = 0
        Me.staStatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(623, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabel1.ToolTipText = "Financier current status."
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(200, 17)
        Me.ToolStripStatusLabel2.Text = "Status 2."
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.AutoSize = False
        Me.ToolStripStatusLabel3.AutoToolTip = True
        Me.ToolStripStatusLabel3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel3.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolStripStatusLabel3.IsLink = True
        Me.ToolStripStatusLabel3.LinkBehavior = System.Windows.Forms.LinkBehavior.AlwaysUnderline
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(200, 17)
        Me.ToolStripStatusLabel3.Tag = "www.velnevel.example"
        Me.ToolStripStatusLabel3.Text = "www.velnevel.example"
        Me.ToolStripStatusLabel3.ToolTipText = "Powered by GalnoTor Systems."
        '
        'MainMenu1
        '
        Me.MainMenu1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.mnuView, Me.mnuWindow, Me.HelpToolStripMenuItem})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(1244, 24)
        Me.MainMenu1.TabIndex = 12
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.toolStripSeparator, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.toolStripSeparator1, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.toolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.NewToolStripMenuItem.Text = "&New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(154, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save &As"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(154, 6)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.PrintToolStripMenuItem.Text = "&Print"
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Image = CType(resources.GetObject("PrintPreviewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintPreviewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.PrintPreviewToolStripMenuItem.Text = "Print Pre&view"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(154, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.toolStripSeparator3, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.toolStripSeparator4, Me.SelectAllToolStripMenuItem, Me.ToolStripSeparator6, Me.SettingsToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.RedoToolStripMenuItem.Text = "&Redo"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(180, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = CType(resources.GetObject("CutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CutToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(180, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(180, 6)
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = My.Resources.Resources.Gear
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+k"
        Me.SettingsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.SettingsToolStripMenuItem.Text = "&Settings..."
        Me.SettingsToolStripMenuItem.ToolTipText = "Display the Settings dialogue."
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshToolStripMenuItem, Me.FirstRunWizardToolStripMenuItem})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(49, 20)
        Me.mnuView.Text = "&View"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RefreshToolStripMenuItem.Text = "&Refresh"
        '
        'FirstRunWizardToolStripMenuItem
        '
        Me.FirstRunWizardToolStripMenuItem.Name = "FirstRunWizardToolStripMenuItem"
        Me.FirstRunWizardToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.FirstRunWizardToolStripMenuItem.Text = "&First run wizard..."
        '
        'mnuWindow
        '
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Size = New System.Drawing.Size(70, 20)
        Me.mnuWindow.Text = "&Window"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.toolStripSeparator5, Me.AboutToolStripMenuItem, Me.EnterRegistrationCodeToolStripMenuItem, Me.AdministratorLoginToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.IndexToolStripMenuItem.Text = "&Index"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(234, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'EnterRegistrationCodeToolStripMenuItem
        '
        Me.EnterRegistrationCodeToolStripMenuItem.Name = "EnterRegistrationCodeToolStripMenuItem"
        Me.EnterRegistrationCodeToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.EnterRegistrationCodeToolStripMenuItem.Text = "&Enter Registration Code..."
        '
        'AdministratorLoginToolStripMenuItem
        '
        Me.AdministratorLoginToolStripMenuItem.Name = "AdministratorLoginToolStripMenuItem"
        Me.AdministratorLoginToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.AdministratorLoginToolStripMenuItem.Text = "A&dministrator login..."
        '
        'tabHome
        '
        Me.tabHome.Controls.Add(Me.txtHome_description)
        Me.tabHome.Controls.Add(Me.lblHome_brought)
        Me.tabHome.Controls.Add(Me.lblHome_OBTELIO)
        Me.tabHome.Controls.Add(Me.picHome_OBTELIO)
        Me.tabHome.Controls.Add(Me.ShapeContainer1)
        Me.tabHome.Location = New System.Drawing.Point(4, 23)
        Me.tabHome.Name = "tabHome"
        Me.tabHome.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHome.Size = New System.Drawing.Size(1232, 497)
        Me.tabHome.TabIndex = 6
        Me.tabHome.Text = "Home"
        Me.tabHome.UseVisualStyleBackColor = True
        '
        'txtHome_description
        '
        Me.txtHome_description.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHome_description.BackColor = System.Drawing.SystemColors.Window
        Me.txtHome_description.CausesValidation = False
        Me.txtHome_description.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtHome_description.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHome_description.Location = New System.Drawing.Point(0, 0)
        Me.txtHome_description.Multiline = True
        Me.txtHome_description.Name = "txtHome_description"
        Me.txtHome_description.ReadOnly = True
        Me.txtHome_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHome_description.ShortcutsEnabled = False
        Me.txtHome_description.Size = New System.Drawing.Size(1232, 395)
        Me.txtHome_description.TabIndex = 0
        Me.txtHome_description.TabStop = False
        '
        'lblHome_brought
        '
        Me.lblHome_brought.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHome_brought.AutoSize = True
        Me.lblHome_brought.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHome_brought.Location = New System.Drawing.Point(1, 398)
        Me.lblHome_brought.Name = "lblHome_brought"
        Me.lblHome_brought.Size = New System.Drawing.Size(134, 16)
        Me.lblHome_brought.TabIndex = 2
        Me.lblHome_brought.Text = "Brought to you by:"
        '
        'lblHome_OBTELIO
        '
        Me.lblHome_OBTELIO.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHome_OBTELIO.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHome_OBTELIO.Location = New System.Drawing.Point(0, 477)
        Me.lblHome_OBTELIO.Name = "lblHome_OBTELIO"
        Me.lblHome_OBTELIO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHome_OBTELIO.Size = New System.Drawing.Size(1226, 18)
        Me.lblHome_OBTELIO.TabIndex = 1
        Me.lblHome_OBTELIO.Text = "Software development. Information and communications technology consulting. "
        Me.lblHome_OBTELIO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picHome_OBTELIO
        '
        Me.picHome_OBTELIO.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picHome_OBTELIO.Image = My.Resources.Resources.OBTELIO
        Me.picHome_OBTELIO.Location = New System.Drawing.Point(0, 416)
        Me.picHome_OBTELIO.Name = "picHome_OBTELIO"
        Me.picHome_OBTELIO.Size = New System.Drawing.Size(1226, 60)
        Me.picHome_OBTELIO.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picHome_OBTELIO.TabIndex = 0
        Me.picHome_OBTELIO.TabStop = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 3)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(1226, 491)
        Me.ShapeContainer1.TabIndex = 5
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 0
        Me.LineShape1.X2 = 1222
        Me.LineShape1.Y1 = 412
        Me.LineShape1.Y2 = 412
        '
        'tabFinPlan
        '
        Me.tabFinPlan.AutoScroll = True
        Me.tabFinPlan.Controls.Add(Me.grpFp_recommendations)
        Me.tabFinPlan.Controls.Add(Me.btnFp_start)
        Me.tabFinPlan.Controls.Add(Me.btnFp_new_fp)
        Me.tabFinPlan.Controls.Add(Me.lblFP_bank_account)
        Me.tabFinPlan.Controls.Add(Me.cboFP_bank_accounts)
        Me.tabFinPlan.Controls.Add(Me.cboFp_week_ending)
        Me.tabFinPlan.Controls.Add(Me.grpFp)
        Me.tabFinPlan.Controls.Add(Me.lblFP_Choose_existing)
        Me.tabFinPlan.Controls.Add(Me.DateTimePicker_FP)
        Me.tabFinPlan.Location = New System.Drawing.Point(4, 23)
        Me.tabFinPlan.Name = "tabFinPlan"
        Me.tabFinPlan.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFinPlan.Size = New System.Drawing.Size(1232, 497)
        Me.tabFinPlan.TabIndex = 5
        Me.tabFinPlan.Text = "Financial Plan"
        Me.tabFinPlan.UseVisualStyleBackColor = True
        '
        'grpFp_recommendations
        '
        Me.grpFp_recommendations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFp_recommendations.CausesValidation = False
        Me.grpFp_recommendations.Controls.Add(Me.txtFp_recommendations)
        Me.grpFp_recommendations.Location = New System.Drawing.Point(1087, 6)
        Me.grpFp_recommendations.Name = "grpFp_recommendations"
        Me.grpFp_recommendations.Size = New System.Drawing.Size(146, 485)
        Me.grpFp_recommendations.TabIndex = 7
        Me.grpFp_recommendations.TabStop = False
        Me.grpFp_recommendations.Text = "Recommendations:"
        '
        'txtFp_recommendations
        '
        Me.txtFp_recommendations.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtFp_recommendations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFp_recommendations.Location = New System.Drawing.Point(3, 18)
        Me.txtFp_recommendations.Multiline = True
        Me.txtFp_recommendations.Name = "txtFp_recommendations"
        Me.txtFp_recommendations.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFp_recommendations.Size = New System.Drawing.Size(140, 464)
        Me.txtFp_recommendations.TabIndex = 6
        Me.txtFp_recommendations.Text = "Recommendations."
        '
        'btnFp_start
        '
        Me.btnFp_start.Location = New System.Drawing.Point(873, 8)
        Me.btnFp_start.Name = "btnFp_start"
        Me.btnFp_start.Size = New System.Drawing.Size(180, 24)
        Me.btnFp_start.TabIndex = 5
        Me.btnFp_start.Text = "Start"
        Me.btnFp_start.UseVisualStyleBackColor = True
        '
        'btnFp_new_fp
        '
        Me.btnFp_new_fp.Location = New System.Drawing.Point(387, 8)
        Me.btnFp_new_fp.Name = "btnFp_new_fp"
        Me.btnFp_new_fp.Size = New System.Drawing.Size(180, 24)
        Me.btnFp_new_fp.TabIndex = 2
        Me.btnFp_new_fp.Text = "&New Financial Plan"
        Me.btnFp_new_fp.UseVisualStyleBackColor = True
        '
        'lblFP_bank_account
        '
        Me.lblFP_bank_account.AutoSize = True
        Me.lblFP_bank_account.CausesValidation = False
        Me.lblFP_bank_account.Location = New System.Drawing.Point(10, 13)
        Me.lblFP_bank_account.Name = "lblFP_bank_account"
        Me.lblFP_bank_account.Size = New System.Drawing.Size(96, 14)
        Me.lblFP_bank_account.TabIndex = 0
        Me.lblFP_bank_account.Text = "Bank account:"
        '
        'cboFP_bank_accounts
        '
        Me.cboFP_bank_accounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFP_bank_accounts.FormattingEnabled = True
        Me.cboFP_bank_accounts.Location = New System.Drawing.Point(117, 9)
        Me.cboFP_bank_accounts.MaxDropDownItems = 10
        Me.cboFP_bank_accounts.Name = "cboFP_bank_accounts"
        Me.cboFP_bank_accounts.Size = New System.Drawing.Size(180, 22)
        Me.cboFP_bank_accounts.TabIndex = 0
        Me.cboFP_bank_accounts.TabStop = False
        '
        'cboFp_week_ending
        '
        Me.cboFp_week_ending.DropDownHeight = 1000
        Me.cboFp_week_ending.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFp_week_ending.FormattingEnabled = True
        Me.cboFp_week_ending.IntegralHeight = False
        Me.cboFp_week_ending.Location = New System.Drawing.Point(873, 9)
        Me.cboFp_week_ending.MaxDropDownItems = 30
        Me.cboFp_week_ending.Name = "cboFp_week_ending"
        Me.cboFp_week_ending.Size = New System.Drawing.Size(180, 22)
        Me.cboFp_week_ending.TabIndex = 3
        '
        'grpFp
        '
        Me.grpFp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpFp.BackColor = System.Drawing.Color.Transparent
        Me.grpFp.Controls.Add(Me.BindingNavigator_FP)
        Me.grpFp.Controls.Add(Me.dgvFP)
        Me.grpFp.Controls.Add(Me.lblFp_activation_status)
        Me.grpFp.Controls.Add(Me.btnFp_cancel)
        Me.grpFp.Controls.Add(Me.lblFp_save_status)
        Me.grpFp.Controls.Add(Me.btnFp_activate)
        Me.grpFp.Controls.Add(Me.btnFp_save)
        Me.grpFp.Controls.Add(Me.lblFP_lines)
        Me.grpFp.Controls.Add(Me.lblFp_bank_account_balance)
        Me.grpFp.Controls.Add(Me.txtFp_bank_account_balance)
        Me.grpFp.Controls.Add(Me.txtFp_remainder_value)
        Me.grpFp.Controls.Add(Me.txtFp_total_value)
        Me.grpFp.Controls.Add(Me.lblFp_remainder)
        Me.grpFp.Controls.Add(Me.lblFp_total)
        Me.grpFp.Controls.Add(Me.lblFp_accpay)
        Me.grpFp.Controls.Add(Me.lblFp_income)
        Me.grpFp.Controls.Add(Me.lblFp_accrec)
        Me.grpFp.Controls.Add(Me.txtFp_income)
        Me.grpFp.Controls.Add(Me.txtFp_accpay)
        Me.grpFp.Controls.Add(Me.txtFp_accrec)
        Me.grpFp.Controls.Add(Me.ShapeContainer3)
        Me.grpFp.Location = New System.Drawing.Point(3, 37)
        Me.grpFp.Name = "grpFp"
        Me.grpFp.Size = New System.Drawing.Size(1056, 454)
        Me.grpFp.TabIndex = 4
        Me.grpFp.TabStop = False
        Me.grpFp.Text = "Financial Plan:"
        '
        'BindingNavigator_FP
        '
        Me.BindingNavigator_FP.AddNewItem = Me.BindingNavigator_FP_AddNewItem
        Me.BindingNavigator_FP.BindingSource = Me.FinancierFplineBindingSource
        Me.BindingNavigator_FP.CountItem = Me.BindingNavigator_FP_CountItem
        Me.BindingNavigator_FP.DeleteItem = Me.BindingNavigator_FP_DeleteItem
        Me.BindingNavigator_FP.Dock = System.Windows.Forms.DockStyle.None
        Me.BindingNavigator_FP.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BindingNavigator_FP.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BindingNavigator_FP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigator_FP_MoveFirstItem, Me.BindingNavigator_FP_MovePreviousItem, Me.BindingNavigator_FP_Separator3, Me.BindingNavigator_FP_PositionItem, Me.BindingNavigator_FP_CountItem, Me.BindingNavigator_FP_Separator4, Me.BindingNavigator_FP_MoveNextItem, Me.BindingNavigator_FP_MoveLastItem, Me.BindingNavigator_FP_Separator5, Me.BindingNavigator_FP_AddNewItem, Me.BindingNavigator_FP_DeleteItem})
        Me.BindingNavigator_FP.Location = New System.Drawing.Point(7, 101)
        Me.BindingNavigator_FP.MoveFirstItem = Me.BindingNavigator_FP_MoveFirstItem
        Me.BindingNavigator_FP.MoveLastItem = Me.BindingNavigator_FP_MoveLastItem
        Me.BindingNavigator_FP.MoveNextItem = Me.BindingNavigator_FP_MoveNextItem
        Me.BindingNavigator_FP.MovePreviousItem = Me.BindingNavigator_FP_MovePreviousItem
        Me.BindingNavigator_FP.Name = "BindingNavigator_FP"
        Me.BindingNavigator_FP.PositionItem = Me.BindingNavigator_FP_PositionItem
        Me.BindingNavigator_FP.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.BindingNavigator_FP.Size = New System.Drawing.Size(258, 25)
        Me.BindingNavigator_FP.TabIndex = 18
        Me.BindingNavigator_FP.Text = "BindingNavigator_FP"
        '
        'BindingNavigator_FP_AddNewItem
        '
        Me.BindingNavigator_FP_AddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_AddNewItem.Image = CType(resources.GetObject("BindingNavigator_FP_AddNewItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_AddNewItem.Name = "BindingNavigator_FP_AddNewItem"
        Me.BindingNavigator_FP_AddNewItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_AddNewItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_AddNewItem.Text = "Add new"
        '
        'FinancierFplineBindingSource
        '
        Me.FinancierFplineBindingSource.DataMember = "Financier_Fp_line"
        Me.FinancierFplineBindingSource.DataSource = Me.OBTELIO_memoryDataSet
        '
        'OBTELIO_memoryDataSet
        '
        Me.OBTELIO_memoryDataSet.DataSetName = "OBTELIO_memoryDataSet"
        Me.OBTELIO_memoryDataSet.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'BindingNavigator_FP_CountItem
        '
        Me.BindingNavigator_FP_CountItem.Name = "BindingNavigator_FP_CountItem"
        Me.BindingNavigator_FP_CountItem.Size = New System.Drawing.Size(47, 22)
        Me.BindingNavigator_FP_CountItem.Text = "of {0}"
        Me.BindingNavigator_FP_CountItem.ToolTipText = "Total number of items"
        '
        'BindingNavigator_FP_DeleteItem
        '
        Me.BindingNavigator_FP_DeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_DeleteItem.Image = CType(resources.GetObject("BindingNavigator_FP_DeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_DeleteItem.Name = "BindingNavigator_FP_DeleteItem"
        Me.BindingNavigator_FP_DeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_DeleteItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_DeleteItem.Text = "Delete"
        '
        'BindingNavigator_FP_MoveFirstItem
        '
        Me.BindingNavigator_FP_MoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_MoveFirstItem.Image = CType(resources.GetObject("BindingNavigator_FP_MoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_MoveFirstItem.Name = "BindingNavigator_FP_MoveFirstItem"
        Me.BindingNavigator_FP_MoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_MoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_MoveFirstItem.Text = "Move first"
        '
        'BindingNavigator_FP_MovePreviousItem
        '
        Me.BindingNavigator_FP_MovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_MovePreviousItem.Image = CType(resources.GetObject("BindingNavigator_FP_MovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_MovePreviousItem.Name = "BindingNavigator_FP_MovePreviousItem"
        Me.BindingNavigator_FP_MovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_MovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_MovePreviousItem.Text = "Move previous"
        '
        'BindingNavigator_FP_Separator3
        '
        Me.BindingNavigator_FP_Separator3.Name = "BindingNavigator_FP_Separator3"
        Me.BindingNavigator_FP_Separator3.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigator_FP_PositionItem
        '
        Me.BindingNavigator_FP_PositionItem.AccessibleName = "Position"
        Me.BindingNavigator_FP_PositionItem.AutoSize = False
        Me.BindingNavigator_FP_PositionItem.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BindingNavigator_FP_PositionItem.Name = "BindingNavigator_FP_PositionItem"
        Me.BindingNavigator_FP_PositionItem.Size = New System.Drawing.Size(50, 22)
        Me.BindingNavigator_FP_PositionItem.Text = "0"
        Me.BindingNavigator_FP_PositionItem.ToolTipText = "Current position"
        '
        'BindingNavigator_FP_Separator4
        '
        Me.BindingNavigator_FP_Separator4.Name = "BindingNavigator_FP_Separator4"
        Me.BindingNavigator_FP_Separator4.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigator_FP_MoveNextItem
        '
        Me.BindingNavigator_FP_MoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_MoveNextItem.Image = CType(resources.GetObject("BindingNavigator_FP_MoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_MoveNextItem.Name = "BindingNavigator_FP_MoveNextItem"
        Me.BindingNavigator_FP_MoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_MoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_MoveNextItem.Text = "Move next"
        '
        'BindingNavigator_FP_MoveLastItem
        '
        Me.BindingNavigator_FP_MoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_FP_MoveLastItem.Image = CType(resources.GetObject("BindingNavigator_FP_MoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_FP_MoveLastItem.Name = "BindingNavigator_FP_MoveLastItem"
        Me.BindingNavigator_FP_MoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_FP_MoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_FP_MoveLastItem.Text = "Move last"
        '
        'BindingNavigator_FP_Separator5
        '
        Me.BindingNavigator_FP_Separator5.Name = "BindingNavigator_FP_Separator5"
        Me.BindingNavigator_FP_Separator5.Size = New System.Drawing.Size(6, 25)
        '
        'dgvFP
        '
        Me.dgvFP.AllowUserToAddRows = False
        DataGridViewCellStyle24.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvFP.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle24
        Me.dgvFP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvFP.AutoGenerateColumns = False
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.GradientActiveCaption
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFP.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.dgvFP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFP.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FP_IdDataGridViewTextBoxColumn, Me.FP_Item_DataGridViewTextBoxColumn, Me.FP_FPIdDataGridViewTextBoxColumn, Me.FP_CreditorDataGridViewTextBoxColumn, Me.FP_DescriptionDataGridViewTextBoxColumn, Me.FP_PaymentTypeDataGridViewTextBoxColumn, Me.FP_Fp1amountDataGridViewTextBoxColumn, Me.FP_AmountDataGridViewTextBoxColumn, Me.FP_NoteDataGridViewTextBoxColumn})
        Me.dgvFP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.dgvFP.DataSource = Me.FinancierFplineBindingSource
        Me.dgvFP.GridColor = System.Drawing.SystemColors.ActiveCaption
        Me.dgvFP.Location = New System.Drawing.Point(7, 127)
        Me.dgvFP.MultiSelect = False
        Me.dgvFP.Name = "dgvFP"
        Me.dgvFP.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvFP.RowHeadersVisible = False
        Me.dgvFP.Size = New System.Drawing.Size(1043, 229)
        Me.dgvFP.TabIndex = 4
        '
        'FP_IdDataGridViewTextBoxColumn
        '
        Me.FP_IdDataGridViewTextBoxColumn.DataPropertyName = "Id"
        Me.FP_IdDataGridViewTextBoxColumn.HeaderText = "Id"
        Me.FP_IdDataGridViewTextBoxColumn.Name = "FP_IdDataGridViewTextBoxColumn"
        Me.FP_IdDataGridViewTextBoxColumn.Visible = False
        '
        'FP_Item_DataGridViewTextBoxColumn
        '
        Me.FP_Item_DataGridViewTextBoxColumn.DataPropertyName = "Item_"
        Me.FP_Item_DataGridViewTextBoxColumn.HeaderText = "Item_"
        Me.FP_Item_DataGridViewTextBoxColumn.Name = "FP_Item_DataGridViewTextBoxColumn"
        Me.FP_Item_DataGridViewTextBoxColumn.Visible = False
        '
        'FP_FPIdDataGridViewTextBoxColumn
        '
        Me.FP_FPIdDataGridViewTextBoxColumn.DataPropertyName = "FP_Id"
        Me.FP_FPIdDataGridViewTextBoxColumn.HeaderText = "FP_Id"
        Me.FP_FPIdDataGridViewTextBoxColumn.Name = "FP_FPIdDataGridViewTextBoxColumn"
        Me.FP_FPIdDataGridViewTextBoxColumn.Visible = False
        '
        'FP_CreditorDataGridViewTextBoxColumn
        '
        Me.FP_CreditorDataGridViewTextBoxColumn.DataPropertyName = "Creditor"
        Me.FP_CreditorDataGridViewTextBoxColumn.HeaderText = "Creditor"
        Me.FP_CreditorDataGridViewTextBoxColumn.Name = "FP_CreditorDataGridViewTextBoxColumn"
        Me.FP_CreditorDataGridViewTextBoxColumn.Width = 150
        '
        'FP_DescriptionDataGridViewTextBoxColumn
        '
        Me.FP_DescriptionDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FP_DescriptionDataGridViewTextBoxColumn.DataPropertyName = "Description"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.NullValue = " "
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FP_DescriptionDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle26
        Me.FP_DescriptionDataGridViewTextBoxColumn.HeaderText = "Description"
        Me.FP_DescriptionDataGridViewTextBoxColumn.Name = "FP_DescriptionDataGridViewTextBoxColumn"
        Me.FP_DescriptionDataGridViewTextBoxColumn.Width = 102
        '
        'FP_PaymentTypeDataGridViewTextBoxColumn
        '
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.DataPropertyName = "Payment_Type"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle21
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.HeaderText = "Payment Type"
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.Name = "FP_PaymentTypeDataGridViewTextBoxColumn"
        Me.FP_PaymentTypeDataGridViewTextBoxColumn.Width = 170
        '
        'FP_Fp1amountDataGridViewTextBoxColumn
        '
        Me.FP_Fp1amountDataGridViewTextBoxColumn.DataPropertyName = "Fp1_amount"
        Me.FP_Fp1amountDataGridViewTextBoxColumn.HeaderText = "Fp1_amount"
        Me.FP_Fp1amountDataGridViewTextBoxColumn.Name = "FP_Fp1amountDataGridViewTextBoxColumn"
        Me.FP_Fp1amountDataGridViewTextBoxColumn.Visible = False
        '
        'FP_AmountDataGridViewTextBoxColumn
        '
        Me.FP_AmountDataGridViewTextBoxColumn.DataPropertyName = "Actual_Amount"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle22.Format = "N2"
        DataGridViewCellStyle22.NullValue = "0"
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.FP_AmountDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle22
        Me.FP_AmountDataGridViewTextBoxColumn.HeaderText = "Amount"
        Me.FP_AmountDataGridViewTextBoxColumn.Name = "FP_AmountDataGridViewTextBoxColumn"
        Me.FP_AmountDataGridViewTextBoxColumn.Width = 120
        '
        'FP_NoteDataGridViewTextBoxColumn
        '
        Me.FP_NoteDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FP_NoteDataGridViewTextBoxColumn.DataPropertyName = "Note_"
        Me.FP_NoteDataGridViewTextBoxColumn.HeaderText = "Note"
        Me.FP_NoteDataGridViewTextBoxColumn.Name = "FP_NoteDataGridViewTextBoxColumn"
        '
        'lblFp_activation_status
        '
        Me.lblFp_activation_status.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFp_activation_status.AutoSize = True
        Me.lblFp_activation_status.CausesValidation = False
        Me.lblFp_activation_status.Location = New System.Drawing.Point(193, 398)
        Me.lblFp_activation_status.Name = "lblFp_activation_status"
        Me.lblFp_activation_status.Size = New System.Drawing.Size(205, 14)
        Me.lblFp_activation_status.TabIndex = 0
        Me.lblFp_activation_status.Text = "Financial plan activation status."
        '
        'btnFp_cancel
        '
        Me.btnFp_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFp_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnFp_cancel.Location = New System.Drawing.Point(7, 422)
        Me.btnFp_cancel.Name = "btnFp_cancel"
        Me.btnFp_cancel.Size = New System.Drawing.Size(180, 25)
        Me.btnFp_cancel.TabIndex = 7
        Me.btnFp_cancel.Text = "&Cancel"
        '
        'lblFp_save_status
        '
        Me.lblFp_save_status.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFp_save_status.AutoSize = True
        Me.lblFp_save_status.CausesValidation = False
        Me.lblFp_save_status.Location = New System.Drawing.Point(193, 369)
        Me.lblFp_save_status.Name = "lblFp_save_status"
        Me.lblFp_save_status.Size = New System.Drawing.Size(174, 14)
        Me.lblFp_save_status.TabIndex = 0
        Me.lblFp_save_status.Text = "Financial plan save status."
        '
        'btnFp_activate
        '
        Me.btnFp_activate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFp_activate.Location = New System.Drawing.Point(7, 393)
        Me.btnFp_activate.Name = "btnFp_activate"
        Me.btnFp_activate.Size = New System.Drawing.Size(180, 25)
        Me.btnFp_activate.TabIndex = 6
        Me.btnFp_activate.Text = "&Activate"
        Me.btnFp_activate.UseVisualStyleBackColor = True
        '
        'btnFp_save
        '
        Me.btnFp_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFp_save.Location = New System.Drawing.Point(7, 364)
        Me.btnFp_save.Name = "btnFp_save"
        Me.btnFp_save.Size = New System.Drawing.Size(180, 25)
        Me.btnFp_save.TabIndex = 5
        Me.btnFp_save.Text = "&Save"
        '
        'lblFP_lines
        '
        Me.lblFP_lines.AutoSize = True
        Me.lblFP_lines.CausesValidation = False
        Me.lblFP_lines.Location = New System.Drawing.Point(6, 87)
        Me.lblFP_lines.Name = "lblFP_lines"
        Me.lblFP_lines.Size = New System.Drawing.Size(130, 14)
        Me.lblFP_lines.TabIndex = 0
        Me.lblFP_lines.Text = "Financial plan lines:"
        '
        'lblFp_bank_account_balance
        '
        Me.lblFp_bank_account_balance.AutoSize = True
        Me.lblFp_bank_account_balance.CausesValidation = False
        Me.lblFp_bank_account_balance.Location = New System.Drawing.Point(575, 19)
        Me.lblFp_bank_account_balance.Name = "lblFp_bank_account_balance"
        Me.lblFp_bank_account_balance.Size = New System.Drawing.Size(235, 14)
        Me.lblFp_bank_account_balance.TabIndex = 0
        Me.lblFp_bank_account_balance.Text = "Week ending bank account balance:"
        '
        'txtFp_bank_account_balance
        '
        Me.txtFp_bank_account_balance.Location = New System.Drawing.Point(870, 14)
        Me.txtFp_bank_account_balance.Name = "txtFp_bank_account_balance"
        Me.txtFp_bank_account_balance.ShortcutsEnabled = False
        Me.txtFp_bank_account_balance.Size = New System.Drawing.Size(180, 22)
        Me.txtFp_bank_account_balance.TabIndex = 0
        Me.txtFp_bank_account_balance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFp_bank_account_balance.WordWrap = False
        '
        'txtFp_remainder_value
        '
        Me.txtFp_remainder_value.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtFp_remainder_value.BackColor = System.Drawing.SystemColors.Window
        Me.txtFp_remainder_value.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFp_remainder_value.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtFp_remainder_value.ForeColor = System.Drawing.Color.Black
        Me.txtFp_remainder_value.Location = New System.Drawing.Point(963, 385)
        Me.txtFp_remainder_value.Name = "txtFp_remainder_value"
        Me.txtFp_remainder_value.ReadOnly = True
        Me.txtFp_remainder_value.ShortcutsEnabled = False
        Me.txtFp_remainder_value.Size = New System.Drawing.Size(84, 15)
        Me.txtFp_remainder_value.TabIndex = 0
        Me.txtFp_remainder_value.TabStop = False
        Me.txtFp_remainder_value.Text = "Loading..."
        Me.txtFp_remainder_value.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFp_total_value
        '
        Me.txtFp_total_value.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtFp_total_value.BackColor = System.Drawing.SystemColors.Window
        Me.txtFp_total_value.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFp_total_value.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtFp_total_value.ForeColor = System.Drawing.Color.Black
        Me.txtFp_total_value.Location = New System.Drawing.Point(963, 364)
        Me.txtFp_total_value.Name = "txtFp_total_value"
        Me.txtFp_total_value.ReadOnly = True
        Me.txtFp_total_value.ShortcutsEnabled = False
        Me.txtFp_total_value.Size = New System.Drawing.Size(84, 15)
        Me.txtFp_total_value.TabIndex = 0
        Me.txtFp_total_value.TabStop = False
        Me.txtFp_total_value.Text = "Loading..."
        Me.txtFp_total_value.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFp_remainder
        '
        Me.lblFp_remainder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFp_remainder.AutoSize = True
        Me.lblFp_remainder.CausesValidation = False
        Me.lblFp_remainder.Location = New System.Drawing.Point(822, 385)
        Me.lblFp_remainder.Name = "lblFp_remainder"
        Me.lblFp_remainder.Size = New System.Drawing.Size(79, 14)
        Me.lblFp_remainder.TabIndex = 12
        Me.lblFp_remainder.Text = "Remainder:"
        Me.lblFp_remainder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFp_total
        '
        Me.lblFp_total.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFp_total.AutoSize = True
        Me.lblFp_total.CausesValidation = False
        Me.lblFp_total.Location = New System.Drawing.Point(822, 364)
        Me.lblFp_total.Name = "lblFp_total"
        Me.lblFp_total.Size = New System.Drawing.Size(130, 14)
        Me.lblFp_total.TabIndex = 7
        Me.lblFp_total.Text = "Financial plan total:"
        Me.lblFp_total.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFp_accpay
        '
        Me.lblFp_accpay.AutoSize = True
        Me.lblFp_accpay.CausesValidation = False
        Me.lblFp_accpay.Location = New System.Drawing.Point(575, 107)
        Me.lblFp_accpay.Name = "lblFp_accpay"
        Me.lblFp_accpay.Size = New System.Drawing.Size(160, 14)
        Me.lblFp_accpay.TabIndex = 0
        Me.lblFp_accpay.Text = "Accounts payable (bills):"
        '
        'lblFp_income
        '
        Me.lblFp_income.AutoSize = True
        Me.lblFp_income.CausesValidation = False
        Me.lblFp_income.Location = New System.Drawing.Point(575, 48)
        Me.lblFp_income.Name = "lblFp_income"
        Me.lblFp_income.Size = New System.Drawing.Size(58, 14)
        Me.lblFp_income.TabIndex = 0
        Me.lblFp_income.Text = "Income:"
        '
        'lblFp_accrec
        '
        Me.lblFp_accrec.AutoSize = True
        Me.lblFp_accrec.CausesValidation = False
        Me.lblFp_accrec.Location = New System.Drawing.Point(575, 78)
        Me.lblFp_accrec.Name = "lblFp_accrec"
        Me.lblFp_accrec.Size = New System.Drawing.Size(199, 14)
        Me.lblFp_accrec.TabIndex = 0
        Me.lblFp_accrec.Text = "Accounts receivable (debtors):"
        '
        'txtFp_income
        '
        Me.txtFp_income.Location = New System.Drawing.Point(870, 43)
        Me.txtFp_income.Name = "txtFp_income"
        Me.txtFp_income.ShortcutsEnabled = False
        Me.txtFp_income.Size = New System.Drawing.Size(180, 22)
        Me.txtFp_income.TabIndex = 1
        Me.txtFp_income.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFp_income.WordWrap = False
        '
        'txtFp_accpay
        '
        Me.txtFp_accpay.Location = New System.Drawing.Point(870, 101)
        Me.txtFp_accpay.Name = "txtFp_accpay"
        Me.txtFp_accpay.ShortcutsEnabled = False
        Me.txtFp_accpay.Size = New System.Drawing.Size(180, 22)
        Me.txtFp_accpay.TabIndex = 3
        Me.txtFp_accpay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFp_accrec
        '
        Me.txtFp_accrec.Location = New System.Drawing.Point(870, 72)
        Me.txtFp_accrec.Name = "txtFp_accrec"
        Me.txtFp_accrec.ShortcutsEnabled = False
        Me.txtFp_accrec.Size = New System.Drawing.Size(180, 22)
        Me.txtFp_accrec.TabIndex = 2
        Me.txtFp_accrec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(3, 18)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape4})
        Me.ShapeContainer3.Size = New System.Drawing.Size(1050, 433)
        Me.ShapeContainer3.TabIndex = 22
        Me.ShapeContainer3.TabStop = False
        '
        'LineShape4
        '
        Me.LineShape4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LineShape4.Name = "LineShape4"
        Me.LineShape4.X1 = 812
        Me.LineShape4.X2 = 811
        Me.LineShape4.Y1 = 345
        Me.LineShape4.Y2 = 404
        '
        'lblFP_Choose_existing
        '
        Me.lblFP_Choose_existing.AutoSize = True
        Me.lblFP_Choose_existing.CausesValidation = False
        Me.lblFP_Choose_existing.Location = New System.Drawing.Point(575, 15)
        Me.lblFP_Choose_existing.Name = "lblFP_Choose_existing"
        Me.lblFP_Choose_existing.Size = New System.Drawing.Size(219, 14)
        Me.lblFP_Choose_existing.TabIndex = 0
        Me.lblFP_Choose_existing.Text = "Choose an existing financial plan:"
        Me.lblFP_Choose_existing.UseMnemonic = False
        '
        'DateTimePicker_FP
        '
        Me.DateTimePicker_FP.Location = New System.Drawing.Point(575, 9)
        Me.DateTimePicker_FP.Name = "DateTimePicker_FP"
        Me.DateTimePicker_FP.Size = New System.Drawing.Size(234, 22)
        Me.DateTimePicker_FP.TabIndex = 1
        '
        'tabSas
        '
        Me.tabSas.Controls.Add(Me.grpSas_bas)
        Me.tabSas.Controls.Add(Me.grpSas)
        Me.tabSas.Location = New System.Drawing.Point(4, 23)
        Me.tabSas.Name = "tabSas"
        Me.tabSas.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSas.Size = New System.Drawing.Size(1232, 497)
        Me.tabSas.TabIndex = 4
        Me.tabSas.Text = "Set-Asides"
        Me.tabSas.ToolTipText = "Change the name of the current bank account."
        Me.tabSas.UseVisualStyleBackColor = True
        '
        'grpSas_bas
        '
        Me.grpSas_bas.Controls.Add(Me.btnSas_edit_bank_account_name)
        Me.grpSas_bas.Controls.Add(Me.txtSas_bank_account_balance)
        Me.grpSas_bas.Controls.Add(Me.cboSas_bank_accounts)
        Me.grpSas_bas.Controls.Add(Me.lblSas_updated)
        Me.grpSas_bas.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpSas_bas.Location = New System.Drawing.Point(9, 13)
        Me.grpSas_bas.Name = "grpSas_bas"
        Me.grpSas_bas.Size = New System.Drawing.Size(900, 58)
        Me.grpSas_bas.TabIndex = 0
        Me.grpSas_bas.TabStop = False
        Me.grpSas_bas.Text = "Bank account balance:"
        '
        'btnSas_edit_bank_account_name
        '
        Me.btnSas_edit_bank_account_name.BackColor = System.Drawing.Color.Transparent
        Me.btnSas_edit_bank_account_name.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSas_edit_bank_account_name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnSas_edit_bank_account_name.Location = New System.Drawing.Point(405, 21)
        Me.btnSas_edit_bank_account_name.Name = "btnSas_edit_bank_account_name"
        Me.btnSas_edit_bank_account_name.Size = New System.Drawing.Size(180, 26)
        Me.btnSas_edit_bank_account_name.TabIndex = 8
        Me.btnSas_edit_bank_account_name.Text = "Edit bank &account name"
        Me.btnSas_edit_bank_account_name.UseVisualStyleBackColor = False
        '
        'txtSas_bank_account_balance
        '
        Me.txtSas_bank_account_balance.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSas_bank_account_balance.Location = New System.Drawing.Point(210, 22)
        Me.txtSas_bank_account_balance.Name = "txtSas_bank_account_balance"
        Me.txtSas_bank_account_balance.Size = New System.Drawing.Size(180, 23)
        Me.txtSas_bank_account_balance.TabIndex = 7
        Me.txtSas_bank_account_balance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSas_bank_account_balance.WordWrap = False
        '
        'cboSas_bank_accounts
        '
        Me.cboSas_bank_accounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSas_bank_accounts.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSas_bank_accounts.FormattingEnabled = True
        Me.cboSas_bank_accounts.Location = New System.Drawing.Point(7, 22)
        Me.cboSas_bank_accounts.MaxDropDownItems = 10
        Me.cboSas_bank_accounts.Name = "cboSas_bank_accounts"
        Me.cboSas_bank_accounts.Size = New System.Drawing.Size(190, 24)
        Me.cboSas_bank_accounts.TabIndex = 6
        '
        'lblSas_updated
        '
        Me.lblSas_updated.AutoSize = True
        Me.lblSas_updated.CausesValidation = False
        Me.lblSas_updated.Location = New System.Drawing.Point(600, 28)
        Me.lblSas_updated.Name = "lblSas_updated"
        Me.lblSas_updated.Size = New System.Drawing.Size(96, 14)
        Me.lblSas_updated.TabIndex = 0
        Me.lblSas_updated.Text = "Last updated:"
        '
        'grpSas
        '
        Me.grpSas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpSas.Controls.Add(Me.btnSas_save)
        Me.grpSas.Controls.Add(Me.BindingNavigator_Sas)
        Me.grpSas.Controls.Add(Me.dgvSas)
        Me.grpSas.Controls.Add(Me.btnSas_cancel)
        Me.grpSas.Location = New System.Drawing.Point(9, 78)
        Me.grpSas.Name = "grpSas"
        Me.grpSas.Size = New System.Drawing.Size(900, 413)
        Me.grpSas.TabIndex = 0
        Me.grpSas.TabStop = False
        Me.grpSas.Text = "Set-asides:"
        '
        'btnSas_save
        '
        Me.btnSas_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSas_save.Location = New System.Drawing.Point(7, 379)
        Me.btnSas_save.Name = "btnSas_save"
        Me.btnSas_save.Size = New System.Drawing.Size(180, 25)
        Me.btnSas_save.TabIndex = 0
        Me.btnSas_save.Text = "&Save"
        '
        'BindingNavigator_Sas
        '
        Me.BindingNavigator_Sas.AddNewItem = Me.BindingNavigator_Sas_AddNewItem
        Me.BindingNavigator_Sas.BindingSource = Me.FinancierSetasideBindingSource
        Me.BindingNavigator_Sas.CountItem = Me.BindingNavigator_Sas_CountItem
        Me.BindingNavigator_Sas.DeleteItem = Me.BindingNavigator_Sas_DeleteItem
        Me.BindingNavigator_Sas.Dock = System.Windows.Forms.DockStyle.None
        Me.BindingNavigator_Sas.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BindingNavigator_Sas.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.BindingNavigator_Sas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigator_Sas_MoveFirstItem, Me.BindingNavigator_Sas_MovePreviousItem, Me.BindingNavigator_Sas_Separator, Me.BindingNavigator_Sas_PositionItem, Me.BindingNavigator_Sas_CountItem, Me.BindingNavigator_Sas_Separator1, Me.BindingNavigator_Sas_MoveNextItem, Me.BindingNavigator_Sas_MoveLastItem, Me.BindingNavigator_Sas_Separator2, Me.BindingNavigator_Sas_AddNewItem, Me.BindingNavigator_Sas_DeleteItem})
        Me.BindingNavigator_Sas.Location = New System.Drawing.Point(6, 18)
        Me.BindingNavigator_Sas.MoveFirstItem = Me.BindingNavigator_Sas_MoveFirstItem
        Me.BindingNavigator_Sas.MoveLastItem = Me.BindingNavigator_Sas_MoveLastItem
        Me.BindingNavigator_Sas.MoveNextItem = Me.BindingNavigator_Sas_MoveNextItem
        Me.BindingNavigator_Sas.MovePreviousItem = Me.BindingNavigator_Sas_MovePreviousItem
        Me.BindingNavigator_Sas.Name = "BindingNavigator_Sas"
        Me.BindingNavigator_Sas.PositionItem = Me.BindingNavigator_Sas_PositionItem
        Me.BindingNavigator_Sas.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.BindingNavigator_Sas.Size = New System.Drawing.Size(258, 25)
        Me.BindingNavigator_Sas.TabIndex = 19
        Me.BindingNavigator_Sas.Text = "BindingNavigator_Sas"
        '
        'BindingNavigator_Sas_AddNewItem
        '
        Me.BindingNavigator_Sas_AddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_AddNewItem.Image = CType(resources.GetObject("BindingNavigator_Sas_AddNewItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_AddNewItem.Name = "BindingNavigator_Sas_AddNewItem"
        Me.BindingNavigator_Sas_AddNewItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_AddNewItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_AddNewItem.Text = "Add new"
        '
        'FinancierSetasideBindingSource
        '
        Me.FinancierSetasideBindingSource.DataMember = "Financier_Setaside"
        Me.FinancierSetasideBindingSource.DataSource = Me.OBTELIO_memoryDataSet
        '
        'BindingNavigator_Sas_CountItem
        '
        Me.BindingNavigator_Sas_CountItem.Name = "BindingNavigator_Sas_CountItem"
        Me.BindingNavigator_Sas_CountItem.Size = New System.Drawing.Size(47, 22)
        Me.BindingNavigator_Sas_CountItem.Text = "of {0}"
        Me.BindingNavigator_Sas_CountItem.ToolTipText = "Total number of items"
        '
        'BindingNavigator_Sas_DeleteItem
        '
        Me.BindingNavigator_Sas_DeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_DeleteItem.Image = CType(resources.GetObject("BindingNavigator_Sas_DeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_DeleteItem.Name = "BindingNavigator_Sas_DeleteItem"
        Me.BindingNavigator_Sas_DeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_DeleteItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_DeleteItem.Text = "Delete"
        '
        'BindingNavigator_Sas_MoveFirstItem
        '
        Me.BindingNavigator_Sas_MoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_MoveFirstItem.Image = CType(resources.GetObject("BindingNavigator_Sas_MoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_MoveFirstItem.Name = "BindingNavigator_Sas_MoveFirstItem"
        Me.BindingNavigator_Sas_MoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_MoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_MoveFirstItem.Text = "Move first"
        '
        'BindingNavigator_Sas_MovePreviousItem
        '
        Me.BindingNavigator_Sas_MovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_MovePreviousItem.Image = CType(resources.GetObject("BindingNavigator_Sas_MovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_MovePreviousItem.Name = "BindingNavigator_Sas_MovePreviousItem"
        Me.BindingNavigator_Sas_MovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_MovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_MovePreviousItem.Text = "Move previous"
        '
        'BindingNavigator_Sas_Separator
        '
        Me.BindingNavigator_Sas_Separator.Name = "BindingNavigator_Sas_Separator"
        Me.BindingNavigator_Sas_Separator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigator_Sas_PositionItem
        '
        Me.BindingNavigator_Sas_PositionItem.AccessibleName = "Position"
        Me.BindingNavigator_Sas_PositionItem.AutoSize = False
        Me.BindingNavigator_Sas_PositionItem.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BindingNavigator_Sas_PositionItem.Name = "BindingNavigator_Sas_PositionItem"
        Me.BindingNavigator_Sas_PositionItem.Size = New System.Drawing.Size(50, 22)
        Me.BindingNavigator_Sas_PositionItem.Text = "0"
        Me.BindingNavigator_Sas_PositionItem.ToolTipText = "Current position"
        '
        'BindingNavigator_Sas_Separator1
        '
        Me.BindingNavigator_Sas_Separator1.Name = "BindingNavigator_Sas_Separator1"
        Me.BindingNavigator_Sas_Separator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigator_Sas_MoveNextItem
        '
        Me.BindingNavigator_Sas_MoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_MoveNextItem.Image = CType(resources.GetObject("BindingNavigator_Sas_MoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_MoveNextItem.Name = "BindingNavigator_Sas_MoveNextItem"
        Me.BindingNavigator_Sas_MoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_MoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_MoveNextItem.Text = "Move next"
        '
        'BindingNavigator_Sas_MoveLastItem
        '
        Me.BindingNavigator_Sas_MoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigator_Sas_MoveLastItem.Image = CType(resources.GetObject("BindingNavigator_Sas_MoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigator_Sas_MoveLastItem.Name = "BindingNavigator_Sas_MoveLastItem"
        Me.BindingNavigator_Sas_MoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigator_Sas_MoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigator_Sas_MoveLastItem.Text = "Move last"
        '
        'BindingNavigator_Sas_Separator2
        '
        Me.BindingNavigator_Sas_Separator2.Name = "BindingNavigator_Sas_Separator2"
        Me.BindingNavigator_Sas_Separator2.Size = New System.Drawing.Size(6, 25)
        '
        'dgvSas
        '
        Me.dgvSas.AllowUserToAddRows = False
        Me.dgvSas.AllowUserToDeleteRows = False
        Me.dgvSas.AllowUserToResizeRows = False
        DataGridViewCellStyle23.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgvSas.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle23
        Me.dgvSas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSas.AutoGenerateColumns = False
        Me.dgvSas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Sas_IdDataGridViewColumn, Me.Sas_Bank_accountIdDataGridViewColumn, Me.Sas_NameDataGridViewTextBoxColumn, Me.Sas_AmountDataGridViewColumn, Me.Sas_NoteDataGridViewColumn, Me.Sas_UpdatedDataGridViewColumn, Me.Sas_ReserveDataGridViewColumn})
        Me.dgvSas.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.dgvSas.DataSource = Me.FinancierSetasideBindingSource
        Me.dgvSas.Location = New System.Drawing.Point(6, 46)
        Me.dgvSas.MultiSelect = False
        Me.dgvSas.Name = "dgvSas"
        Me.dgvSas.RowHeadersVisible = False
        Me.dgvSas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvSas.Size = New System.Drawing.Size(888, 328)
        Me.dgvSas.TabIndex = 1
        '
        'Sas_IdDataGridViewColumn
        '
        Me.Sas_IdDataGridViewColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Sas_IdDataGridViewColumn.DataPropertyName = "Id"
        Me.Sas_IdDataGridViewColumn.HeaderText = "Id"
        Me.Sas_IdDataGridViewColumn.MinimumWidth = 2
        Me.Sas_IdDataGridViewColumn.Name = "Sas_IdDataGridViewColumn"
        Me.Sas_IdDataGridViewColumn.ReadOnly = True
        Me.Sas_IdDataGridViewColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Sas_IdDataGridViewColumn.Visible = False
        Me.Sas_IdDataGridViewColumn.Width = 2
        '
        'Sas_Bank_accountIdDataGridViewColumn
        '
        Me.Sas_Bank_accountIdDataGridViewColumn.DataPropertyName = "Bank_accountId"
        Me.Sas_Bank_accountIdDataGridViewColumn.HeaderText = "Bank_accountId"
        Me.Sas_Bank_accountIdDataGridViewColumn.Name = "Sas_Bank_accountIdDataGridViewColumn"
        Me.Sas_Bank_accountIdDataGridViewColumn.Visible = False
        '
        'Sas_NameDataGridViewTextBoxColumn
        '
        Me.Sas_NameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Sas_NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.Sas_NameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.Sas_NameDataGridViewTextBoxColumn.MinimumWidth = 150
        Me.Sas_NameDataGridViewTextBoxColumn.Name = "Sas_NameDataGridViewTextBoxColumn"
        Me.Sas_NameDataGridViewTextBoxColumn.Width = 150
        '
        'Sas_AmountDataGridViewColumn
        '
        Me.Sas_AmountDataGridViewColumn.DataPropertyName = "Amount"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle20.Format = "N2"
        DataGridViewCellStyle20.NullValue = "0"
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Sas_AmountDataGridViewColumn.DefaultCellStyle = DataGridViewCellStyle20
        Me.Sas_AmountDataGridViewColumn.HeaderText = "Amount"
        Me.Sas_AmountDataGridViewColumn.MinimumWidth = 100
        Me.Sas_AmountDataGridViewColumn.Name = "Sas_AmountDataGridViewColumn"
        Me.Sas_AmountDataGridViewColumn.Width = 150
        '
        'Sas_NoteDataGridViewColumn
        '
        Me.Sas_NoteDataGridViewColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Sas_NoteDataGridViewColumn.DataPropertyName = "Note"
        Me.Sas_NoteDataGridViewColumn.HeaderText = "Note"
        Me.Sas_NoteDataGridViewColumn.Name = "Sas_NoteDataGridViewColumn"
        '
        'Sas_UpdatedDataGridViewColumn
        '
        Me.Sas_UpdatedDataGridViewColumn.DataPropertyName = "Updated"
        Me.Sas_UpdatedDataGridViewColumn.HeaderText = "Updated"
        Me.Sas_UpdatedDataGridViewColumn.Name = "Sas_UpdatedDataGridViewColumn"
        Me.Sas_UpdatedDataGridViewColumn.Visible = False
        '
        'Sas_ReserveDataGridViewColumn
        '
        Me.Sas_ReserveDataGridViewColumn.DataPropertyName = "Reserve"
        Me.Sas_ReserveDataGridViewColumn.HeaderText = "Reserve"
        Me.Sas_ReserveDataGridViewColumn.Name = "Sas_ReserveDataGridViewColumn"
        Me.Sas_ReserveDataGridViewColumn.Visible = False
        '
        'btnSas_cancel
        '
        Me.btnSas_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSas_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSas_cancel.Location = New System.Drawing.Point(193, 379)
        Me.btnSas_cancel.Name = "btnSas_cancel"
        Me.btnSas_cancel.Size = New System.Drawing.Size(180, 25)
        Me.btnSas_cancel.TabIndex = 1
        Me.btnSas_cancel.Text = "&Cancel"
        '
        'tabControl_main
        '
        Me.tabControl_main.Controls.Add(Me.tabHome)
        Me.tabControl_main.Controls.Add(Me.tabAbout)
        Me.tabControl_main.Controls.Add(Me.tabDiagnostic)
        Me.tabControl_main.Controls.Add(Me.tabPassword)
        Me.tabControl_main.Controls.Add(Me.tabSettings)
        Me.tabControl_main.Controls.Add(Me.tabSystem_information)
        Me.tabControl_main.Controls.Add(Me.tabFinPlan)
        Me.tabControl_main.Controls.Add(Me.tabSas)
        Me.tabControl_main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl_main.Location = New System.Drawing.Point(0, 0)
        Me.tabControl_main.Name = "tabControl_main"
        Me.tabControl_main.SelectedIndex = 0
        Me.tabControl_main.Size = New System.Drawing.Size(1240, 524)
        Me.tabControl_main.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabControl_main.TabIndex = 0
        '
        'tabAbout
        '
        Me.tabAbout.Controls.Add(Me.LogoPictureBox)
        Me.tabAbout.Controls.Add(Me.TableLayoutPanelAbout)
        Me.tabAbout.Location = New System.Drawing.Point(4, 23)
        Me.tabAbout.Name = "tabAbout"
        Me.tabAbout.Size = New System.Drawing.Size(1232, 497)
        Me.tabAbout.TabIndex = 9
        Me.tabAbout.Text = "About"
        Me.tabAbout.ToolTipText = "About Financier."
        Me.tabAbout.UseVisualStyleBackColor = True
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.ErrorImage = My.Resources.Resources.Info_tree
        Me.LogoPictureBox.Image = My.Resources.Resources.Info_tree
        Me.LogoPictureBox.InitialImage = My.Resources.Resources.Info_tree
        Me.LogoPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(300, 328)
        Me.LogoPictureBox.TabIndex = 2
        Me.LogoPictureBox.TabStop = False
        '
        'TableLayoutPanelAbout
        '
        Me.TableLayoutPanelAbout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelAbout.ColumnCount = 1
        Me.TableLayoutPanelAbout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelAbout.Controls.Add(Me.txtAbout_OBTELIO_description, 0, 4)
        Me.TableLayoutPanelAbout.Controls.Add(Me.lblAbout_support_web_page_link, 0, 7)
        Me.TableLayoutPanelAbout.Controls.Add(Me.lblAbout_email_support_link, 0, 6)
        Me.TableLayoutPanelAbout.Controls.Add(Me.txtAbout_copyright, 0, 2)
        Me.TableLayoutPanelAbout.Controls.Add(Me.btnAbout_okay, 0, 8)
        Me.TableLayoutPanelAbout.Controls.Add(Me.lblAbout_version, 0, 1)
        Me.TableLayoutPanelAbout.Controls.Add(Me.lblAbout_product_name, 0, 0)
        Me.TableLayoutPanelAbout.Controls.Add(Me.txtAbout_description, 0, 3)
        Me.TableLayoutPanelAbout.Controls.Add(Me.lblAbout_web_link, 0, 5)
        Me.TableLayoutPanelAbout.Location = New System.Drawing.Point(309, 0)
        Me.TableLayoutPanelAbout.Name = "TableLayoutPanelAbout"
        Me.TableLayoutPanelAbout.RowCount = 9
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelAbout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelAbout.Size = New System.Drawing.Size(616, 331)
        Me.TableLayoutPanelAbout.TabIndex = 1
        '
        'txtAbout_OBTELIO_description
        '
        Me.txtAbout_OBTELIO_description.BackColor = System.Drawing.SystemColors.Window
        Me.txtAbout_OBTELIO_description.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAbout_OBTELIO_description.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAbout_OBTELIO_description.Location = New System.Drawing.Point(3, 163)
        Me.txtAbout_OBTELIO_description.Multiline = True
        Me.txtAbout_OBTELIO_description.Name = "txtAbout_OBTELIO_description"
        Me.txtAbout_OBTELIO_description.ReadOnly = True
        Me.txtAbout_OBTELIO_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAbout_OBTELIO_description.Size = New System.Drawing.Size(610, 49)
        Me.txtAbout_OBTELIO_description.TabIndex = 13
        Me.txtAbout_OBTELIO_description.TabStop = False
        '
        'lblAbout_support_web_page_link
        '
        Me.lblAbout_support_web_page_link.AutoSize = True
        Me.lblAbout_support_web_page_link.Location = New System.Drawing.Point(3, 265)
        Me.lblAbout_support_web_page_link.Name = "lblAbout_support_web_page_link"
        Me.lblAbout_support_web_page_link.Size = New System.Drawing.Size(117, 14)
        Me.lblAbout_support_web_page_link.TabIndex = 12
        Me.lblAbout_support_web_page_link.TabStop = True
        Me.lblAbout_support_web_page_link.Text = "Web mail support"
        '
        'lblAbout_email_support_link
        '
        Me.lblAbout_email_support_link.AutoSize = True
        Me.lblAbout_email_support_link.Location = New System.Drawing.Point(3, 240)
        Me.lblAbout_email_support_link.Name = "lblAbout_email_support_link"
        Me.lblAbout_email_support_link.Size = New System.Drawing.Size(93, 14)
        Me.lblAbout_email_support_link.TabIndex = 11
        Me.lblAbout_email_support_link.TabStop = True
        Me.lblAbout_email_support_link.Text = "Email support"
        '
        'txtAbout_copyright
        '
        Me.txtAbout_copyright.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAbout_copyright.Location = New System.Drawing.Point(3, 53)
        Me.txtAbout_copyright.Multiline = True
        Me.txtAbout_copyright.Name = "txtAbout_copyright"
        Me.txtAbout_copyright.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAbout_copyright.Size = New System.Drawing.Size(610, 49)
        Me.txtAbout_copyright.TabIndex = 10
        '
        'btnAbout_okay
        '
        Me.btnAbout_okay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbout_okay.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAbout_okay.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAbout_okay.Location = New System.Drawing.Point(433, 293)
        Me.btnAbout_okay.Name = "btnAbout_okay"
        Me.btnAbout_okay.Size = New System.Drawing.Size(180, 30)
        Me.btnAbout_okay.TabIndex = 7
        Me.btnAbout_okay.Text = "&Okay"
        '
        'lblAbout_version
        '
        Me.lblAbout_version.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAbout_version.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbout_version.Location = New System.Drawing.Point(7, 25)
        Me.lblAbout_version.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblAbout_version.MaximumSize = New System.Drawing.Size(0, 18)
        Me.lblAbout_version.Name = "lblAbout_version"
        Me.lblAbout_version.Size = New System.Drawing.Size(606, 18)
        Me.lblAbout_version.TabIndex = 0
        Me.lblAbout_version.Text = "Version"
        Me.lblAbout_version.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAbout_product_name
        '
        Me.lblAbout_product_name.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAbout_product_name.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbout_product_name.Location = New System.Drawing.Point(7, 0)
        Me.lblAbout_product_name.Margin = New System.Windows.Forms.Padding(7, 0, 3, 0)
        Me.lblAbout_product_name.MaximumSize = New System.Drawing.Size(0, 18)
        Me.lblAbout_product_name.Name = "lblAbout_product_name"
        Me.lblAbout_product_name.Size = New System.Drawing.Size(606, 18)
        Me.lblAbout_product_name.TabIndex = 0
        Me.lblAbout_product_name.Text = "Product Name"
        Me.lblAbout_product_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAbout_description
        '
        Me.txtAbout_description.BackColor = System.Drawing.SystemColors.Window
        Me.txtAbout_description.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAbout_description.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAbout_description.Location = New System.Drawing.Point(3, 108)
        Me.txtAbout_description.Multiline = True
        Me.txtAbout_description.Name = "txtAbout_description"
        Me.txtAbout_description.ReadOnly = True
        Me.txtAbout_description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAbout_description.Size = New System.Drawing.Size(610, 49)
        Me.txtAbout_description.TabIndex = 0
        Me.txtAbout_description.TabStop = False
        '
        'lblAbout_web_link
        '
        Me.lblAbout_web_link.AutoSize = True
        Me.lblAbout_web_link.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAbout_web_link.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAbout_web_link.Location = New System.Drawing.Point(3, 215)
        Me.lblAbout_web_link.Name = "lblAbout_web_link"
        Me.lblAbout_web_link.Size = New System.Drawing.Size(60, 14)
        Me.lblAbout_web_link.TabIndex = 1
        Me.lblAbout_web_link.TabStop = True
        Me.lblAbout_web_link.Text = "Web link"
        '
        'tabDiagnostic
        '
        Me.tabDiagnostic.Controls.Add(Me.lblDiagnostic_last_checked)
        Me.tabDiagnostic.Controls.Add(Me.lblDiagnostic_memory_check)
        Me.tabDiagnostic.Controls.Add(Me.lblDiagnostic_first_run)
        Me.tabDiagnostic.Controls.Add(Me.lblDiagnostic_env_dump)
        Me.tabDiagnostic.Controls.Add(Me.grpDiagnostic)
        Me.tabDiagnostic.Controls.Add(Me.btnDiagnostic_clear_results)
        Me.tabDiagnostic.Controls.Add(Me.lblDiagnostic_actions)
        Me.tabDiagnostic.Controls.Add(Me.btnDiagnostic_check_all)
        Me.tabDiagnostic.Controls.Add(Me.btnDiagnostic_check_memory_structure)
        Me.tabDiagnostic.Controls.Add(Me.btnDiagnostic_first_run)
        Me.tabDiagnostic.Controls.Add(Me.btnDiagnostic_environment_dump)
        Me.tabDiagnostic.Location = New System.Drawing.Point(4, 23)
        Me.tabDiagnostic.Name = "tabDiagnostic"
        Me.tabDiagnostic.Size = New System.Drawing.Size(1232, 497)
        Me.tabDiagnostic.TabIndex = 15
        Me.tabDiagnostic.Text = "Diagnostic"
        Me.tabDiagnostic.UseVisualStyleBackColor = True
        '
        'lblDiagnostic_last_checked
        '
        Me.lblDiagnostic_last_checked.AutoSize = True
        Me.lblDiagnostic_last_checked.Location = New System.Drawing.Point(253, 18)
        Me.lblDiagnostic_last_checked.Name = "lblDiagnostic_last_checked"
        Me.lblDiagnostic_last_checked.Size = New System.Drawing.Size(94, 14)
        Me.lblDiagnostic_last_checked.TabIndex = 19
        Me.lblDiagnostic_last_checked.Text = "Last checked:"
        '
        'lblDiagnostic_memory_check
        '
        Me.lblDiagnostic_memory_check.AutoSize = True
        Me.lblDiagnostic_memory_check.Location = New System.Drawing.Point(253, 161)
        Me.lblDiagnostic_memory_check.Name = "lblDiagnostic_memory_check"
        Me.lblDiagnostic_memory_check.Size = New System.Drawing.Size(49, 14)
        Me.lblDiagnostic_memory_check.TabIndex = 18
        Me.lblDiagnostic_memory_check.Text = "Label3"
        '
        'lblDiagnostic_first_run
        '
        Me.lblDiagnostic_first_run.AutoSize = True
        Me.lblDiagnostic_first_run.Location = New System.Drawing.Point(253, 110)
        Me.lblDiagnostic_first_run.Name = "lblDiagnostic_first_run"
        Me.lblDiagnostic_first_run.Size = New System.Drawing.Size(49, 14)
        Me.lblDiagnostic_first_run.TabIndex = 17
        Me.lblDiagnostic_first_run.Text = "Label2"
        '
        'lblDiagnostic_env_dump
        '
        Me.lblDiagnostic_env_dump.AutoSize = True
        Me.lblDiagnostic_env_dump.Location = New System.Drawing.Point(253, 59)
        Me.lblDiagnostic_env_dump.Name = "lblDiagnostic_env_dump"
        Me.lblDiagnostic_env_dump.Size = New System.Drawing.Size(49, 14)
        Me.lblDiagnostic_env_dump.TabIndex = 16
        Me.lblDiagnostic_env_dump.Text = "Label1"
        '
        'grpDiagnostic
        '
        Me.grpDiagnostic.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDiagnostic.Controls.Add(Me.lblDiagnostic_run_count)
        Me.grpDiagnostic.Controls.Add(Me.chkDiagnostic_testing_machine)
        Me.grpDiagnostic.Controls.Add(Me.chkDiagnostic_development_machine)
        Me.grpDiagnostic.Controls.Add(Me.lblDiagnostic_results)
        Me.grpDiagnostic.Controls.Add(Me.txtDiagnostic_result)
        Me.grpDiagnostic.Location = New System.Drawing.Point(379, 3)
        Me.grpDiagnostic.Name = "grpDiagnostic"
        Me.grpDiagnostic.Size = New System.Drawing.Size(847, 491)
        Me.grpDiagnostic.TabIndex = 15
        Me.grpDiagnostic.TabStop = False
        Me.grpDiagnostic.Text = "Results:"
        '
        'lblDiagnostic_run_count
        '
        Me.lblDiagnostic_run_count.AutoSize = True
        Me.lblDiagnostic_run_count.Location = New System.Drawing.Point(470, 21)
        Me.lblDiagnostic_run_count.Name = "lblDiagnostic_run_count"
        Me.lblDiagnostic_run_count.Size = New System.Drawing.Size(75, 14)
        Me.lblDiagnostic_run_count.TabIndex = 14
        Me.lblDiagnostic_run_count.Text = "Run count:"
        '
        'chkDiagnostic_testing_machine
        '
        Me.chkDiagnostic_testing_machine.AutoCheck = False
        Me.chkDiagnostic_testing_machine.AutoSize = True
        Me.chkDiagnostic_testing_machine.CausesValidation = False
        Me.chkDiagnostic_testing_machine.Location = New System.Drawing.Point(252, 20)
        Me.chkDiagnostic_testing_machine.Name = "chkDiagnostic_testing_machine"
        Me.chkDiagnostic_testing_machine.Size = New System.Drawing.Size(127, 18)
        Me.chkDiagnostic_testing_machine.TabIndex = 10
        Me.chkDiagnostic_testing_machine.Text = "Testing machine"
        Me.chkDiagnostic_testing_machine.UseVisualStyleBackColor = True
        '
        'chkDiagnostic_development_machine
        '
        Me.chkDiagnostic_development_machine.AutoCheck = False
        Me.chkDiagnostic_development_machine.AutoSize = True
        Me.chkDiagnostic_development_machine.CausesValidation = False
        Me.chkDiagnostic_development_machine.Location = New System.Drawing.Point(15, 20)
        Me.chkDiagnostic_development_machine.Name = "chkDiagnostic_development_machine"
        Me.chkDiagnostic_development_machine.Size = New System.Drawing.Size(165, 18)
        Me.chkDiagnostic_development_machine.TabIndex = 9
        Me.chkDiagnostic_development_machine.Text = "Development machine"
        Me.chkDiagnostic_development_machine.UseMnemonic = False
        Me.chkDiagnostic_development_machine.UseVisualStyleBackColor = True
        '
        'lblDiagnostic_results
        '
        Me.lblDiagnostic_results.AutoSize = True
        Me.lblDiagnostic_results.Location = New System.Drawing.Point(12, 59)
        Me.lblDiagnostic_results.Name = "lblDiagnostic_results"
        Me.lblDiagnostic_results.Size = New System.Drawing.Size(85, 14)
        Me.lblDiagnostic_results.TabIndex = 6
        Me.lblDiagnostic_results.Text = "Test results:"
        '
        'txtDiagnostic_result
        '
        Me.txtDiagnostic_result.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDiagnostic_result.Location = New System.Drawing.Point(15, 76)
        Me.txtDiagnostic_result.Multiline = True
        Me.txtDiagnostic_result.Name = "txtDiagnostic_result"
        Me.txtDiagnostic_result.ReadOnly = True
        Me.txtDiagnostic_result.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDiagnostic_result.Size = New System.Drawing.Size(826, 409)
        Me.txtDiagnostic_result.TabIndex = 0
        '
        'btnDiagnostic_clear_results
        '
        Me.btnDiagnostic_clear_results.Location = New System.Drawing.Point(24, 256)
        Me.btnDiagnostic_clear_results.Name = "btnDiagnostic_clear_results"
        Me.btnDiagnostic_clear_results.Size = New System.Drawing.Size(180, 30)
        Me.btnDiagnostic_clear_results.TabIndex = 14
        Me.btnDiagnostic_clear_results.Text = "Clear results"
        Me.btnDiagnostic_clear_results.UseVisualStyleBackColor = True
        '
        'lblDiagnostic_actions
        '
        Me.lblDiagnostic_actions.AutoSize = True
        Me.lblDiagnostic_actions.Location = New System.Drawing.Point(21, 18)
        Me.lblDiagnostic_actions.Name = "lblDiagnostic_actions"
        Me.lblDiagnostic_actions.Size = New System.Drawing.Size(209, 14)
        Me.lblDiagnostic_actions.TabIndex = 13
        Me.lblDiagnostic_actions.Text = "These are actions you can take:"
        '
        'btnDiagnostic_check_all
        '
        Me.btnDiagnostic_check_all.Location = New System.Drawing.Point(24, 202)
        Me.btnDiagnostic_check_all.Name = "btnDiagnostic_check_all"
        Me.btnDiagnostic_check_all.Size = New System.Drawing.Size(180, 30)
        Me.btnDiagnostic_check_all.TabIndex = 12
        Me.btnDiagnostic_check_all.Text = "Check &All"
        Me.btnDiagnostic_check_all.UseVisualStyleBackColor = True
        '
        'btnDiagnostic_check_memory_structure
        '
        Me.btnDiagnostic_check_memory_structure.Location = New System.Drawing.Point(24, 151)
        Me.btnDiagnostic_check_memory_structure.Name = "btnDiagnostic_check_memory_structure"
        Me.btnDiagnostic_check_memory_structure.Size = New System.Drawing.Size(180, 30)
        Me.btnDiagnostic_check_memory_structure.TabIndex = 11
        Me.btnDiagnostic_check_memory_structure.Text = "Check &Memory Structure"
        Me.btnDiagnostic_check_memory_structure.UseVisualStyleBackColor = True
        '
        'btnDiagnostic_first_run
        '
        Me.btnDiagnostic_first_run.Location = New System.Drawing.Point(24, 100)
        Me.btnDiagnostic_first_run.Name = "btnDiagnostic_first_run"
        Me.btnDiagnostic_first_run.Size = New System.Drawing.Size(180, 30)
        Me.btnDiagnostic_first_run.TabIndex = 10
        Me.btnDiagnostic_first_run.Text = "&First Run"
        Me.btnDiagnostic_first_run.UseVisualStyleBackColor = True
        '
        'btnDiagnostic_environment_dump
        '
        Me.btnDiagnostic_environment_dump.Location = New System.Drawing.Point(24, 49)
        Me.btnDiagnostic_environment_dump.Name = "btnDiagnostic_environment_dump"
        Me.btnDiagnostic_environment_dump.Size = New System.Drawing.Size(180, 30)
        Me.btnDiagnostic_environment_dump.TabIndex = 9
        Me.btnDiagnostic_environment_dump.Text = "&Environment Dump"
        Me.btnDiagnostic_environment_dump.UseVisualStyleBackColor = True
        '
        'tabPassword
        '
        Me.tabPassword.Controls.Add(Me.btnPw_cancel)
        Me.tabPassword.Controls.Add(Me.btnPw_okay)
        Me.tabPassword.Controls.Add(Me.txtPw_password)
        Me.tabPassword.Controls.Add(Me.txtPw_username)
        Me.tabPassword.Controls.Add(Me.lblPw_password)
        Me.tabPassword.Controls.Add(Me.lblPw_username)
        Me.tabPassword.Controls.Add(Me.lblPw_heading)
        Me.tabPassword.Location = New System.Drawing.Point(4, 23)
        Me.tabPassword.Name = "tabPassword"
        Me.tabPassword.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPassword.Size = New System.Drawing.Size(1232, 497)
        Me.tabPassword.TabIndex = 10
        Me.tabPassword.Text = "Password"
        Me.tabPassword.UseVisualStyleBackColor = True
        '
        'btnPw_cancel
        '
        Me.btnPw_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnPw_cancel.Location = New System.Drawing.Point(202, 100)
        Me.btnPw_cancel.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.btnPw_cancel.Name = "btnPw_cancel"
        Me.btnPw_cancel.Size = New System.Drawing.Size(180, 28)
        Me.btnPw_cancel.TabIndex = 1
        Me.btnPw_cancel.Text = "&Cancel"
        '
        'btnPw_okay
        '
        Me.btnPw_okay.Location = New System.Drawing.Point(12, 100)
        Me.btnPw_okay.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.btnPw_okay.Name = "btnPw_okay"
        Me.btnPw_okay.Size = New System.Drawing.Size(180, 28)
        Me.btnPw_okay.TabIndex = 0
        Me.btnPw_okay.Text = "&Okay"
        '
        'txtPw_password
        '
        Me.txtPw_password.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPw_password.Location = New System.Drawing.Point(101, 68)
        Me.txtPw_password.Name = "txtPw_password"
        Me.txtPw_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPw_password.Size = New System.Drawing.Size(281, 23)
        Me.txtPw_password.TabIndex = 6
        '
        'txtPw_username
        '
        Me.txtPw_username.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPw_username.Location = New System.Drawing.Point(101, 36)
        Me.txtPw_username.Name = "txtPw_username"
        Me.txtPw_username.Size = New System.Drawing.Size(281, 23)
        Me.txtPw_username.TabIndex = 3
        '
        'lblPw_password
        '
        Me.lblPw_password.AutoSize = True
        Me.lblPw_password.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPw_password.Location = New System.Drawing.Point(9, 76)
        Me.lblPw_password.Name = "lblPw_password"
        Me.lblPw_password.Size = New System.Drawing.Size(76, 16)
        Me.lblPw_password.TabIndex = 7
        Me.lblPw_password.Text = "Password:"
        '
        'lblPw_username
        '
        Me.lblPw_username.AutoSize = True
        Me.lblPw_username.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPw_username.Location = New System.Drawing.Point(9, 44)
        Me.lblPw_username.Name = "lblPw_username"
        Me.lblPw_username.Size = New System.Drawing.Size(83, 16)
        Me.lblPw_username.TabIndex = 5
        Me.lblPw_username.Text = "User name:"
        '
        'lblPw_heading
        '
        Me.lblPw_heading.AutoSize = True
        Me.lblPw_heading.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPw_heading.Location = New System.Drawing.Point(9, 10)
        Me.lblPw_heading.Name = "lblPw_heading"
        Me.lblPw_heading.Size = New System.Drawing.Size(150, 16)
        Me.lblPw_heading.TabIndex = 4
        Me.lblPw_heading.Text = "Enter your password:"
        '
        'tabSettings
        '
        Me.tabSettings.Controls.Add(Me.btnSettings_repeat_last_announcement)
        Me.tabSettings.Controls.Add(Me.grpSettings_registration_status)
        Me.tabSettings.Controls.Add(Me.btnSettings_cancel)
        Me.tabSettings.Controls.Add(Me.btnSettings_okay)
        Me.tabSettings.Controls.Add(Me.grpSettings_personal)
        Me.tabSettings.Controls.Add(Me.grpSettings_country)
        Me.tabSettings.Controls.Add(Me.grpSettings_new_fp_copy_previous)
        Me.tabSettings.Controls.Add(Me.grpSettings_speech_level)
        Me.tabSettings.Controls.Add(Me.grpSettings_start_home)
        Me.tabSettings.Controls.Add(Me.grpSettings_error_reporting)
        Me.tabSettings.Controls.Add(Me.btnSettings_diagnostic)
        Me.tabSettings.Controls.Add(Me.btnSettings_update_me)
        Me.tabSettings.Controls.Add(Me.btnSettings_first_run_wizard)
        Me.tabSettings.Controls.Add(Me.txtSettings_first_name)
        Me.tabSettings.Controls.Add(Me.lblSettings_first_name)
        Me.tabSettings.Controls.Add(Me.chkSettings_min_sys_tray)
        Me.tabSettings.Controls.Add(Me.ShapeContainer2)
        Me.tabSettings.Location = New System.Drawing.Point(4, 23)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.Size = New System.Drawing.Size(1232, 497)
        Me.tabSettings.TabIndex = 8
        Me.tabSettings.Text = "Settings"
        Me.tabSettings.ToolTipText = "Select your choices of settings."
        Me.tabSettings.UseVisualStyleBackColor = True
        '
        'btnSettings_repeat_last_announcement
        '
        Me.btnSettings_repeat_last_announcement.Location = New System.Drawing.Point(970, 105)
        Me.btnSettings_repeat_last_announcement.Name = "btnSettings_repeat_last_announcement"
        Me.btnSettings_repeat_last_announcement.Size = New System.Drawing.Size(230, 25)
        Me.btnSettings_repeat_last_announcement.TabIndex = 38
        Me.btnSettings_repeat_last_announcement.Text = "Repeat last announcement."
        Me.btnSettings_repeat_last_announcement.UseVisualStyleBackColor = True
        '
        'grpSettings_registration_status
        '
        Me.grpSettings_registration_status.Controls.Add(Me.lblSettings_registration_status)
        Me.grpSettings_registration_status.Controls.Add(Me.btnSettings_request_registration)
        Me.grpSettings_registration_status.Controls.Add(Me.btnSettings_enter_registration_code)
        Me.grpSettings_registration_status.Location = New System.Drawing.Point(334, 147)
        Me.grpSettings_registration_status.Name = "grpSettings_registration_status"
        Me.grpSettings_registration_status.Size = New System.Drawing.Size(325, 203)
        Me.grpSettings_registration_status.TabIndex = 37
        Me.grpSettings_registration_status.TabStop = False
        Me.grpSettings_registration_status.Text = "Registration status:"
        '
        'lblSettings_registration_status
        '
        Me.lblSettings_registration_status.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSettings_registration_status.Location = New System.Drawing.Point(6, 28)
        Me.lblSettings_registration_status.Name = "lblSettings_registration_status"
        Me.lblSettings_registration_status.Size = New System.Drawing.Size(312, 70)
        Me.lblSettings_registration_status.TabIndex = 5
        Me.lblSettings_registration_status.Text = "Registration status."
        '
        'btnSettings_request_registration
        '
        Me.btnSettings_request_registration.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSettings_request_registration.Location = New System.Drawing.Point(6, 138)
        Me.btnSettings_request_registration.Name = "btnSettings_request_registration"
        Me.btnSettings_request_registration.Size = New System.Drawing.Size(229, 25)
        Me.btnSettings_request_registration.TabIndex = 32
        Me.btnSettings_request_registration.Text = "&Request Registration."
        '
        'btnSettings_enter_registration_code
        '
        Me.btnSettings_enter_registration_code.Location = New System.Drawing.Point(6, 170)
        Me.btnSettings_enter_registration_code.Name = "btnSettings_enter_registration_code"
        Me.btnSettings_enter_registration_code.Size = New System.Drawing.Size(229, 25)
        Me.btnSettings_enter_registration_code.TabIndex = 28
        Me.btnSettings_enter_registration_code.Text = "Enter Registration &Code."
        Me.btnSettings_enter_registration_code.UseVisualStyleBackColor = True
        '
        'btnSettings_cancel
        '
        Me.btnSettings_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSettings_cancel.Location = New System.Drawing.Point(1090, 320)
        Me.btnSettings_cancel.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.btnSettings_cancel.Name = "btnSettings_cancel"
        Me.btnSettings_cancel.Size = New System.Drawing.Size(110, 30)
        Me.btnSettings_cancel.TabIndex = 1
        Me.btnSettings_cancel.Text = "&Cancel"
        '
        'btnSettings_okay
        '
        Me.btnSettings_okay.Location = New System.Drawing.Point(970, 320)
        Me.btnSettings_okay.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.btnSettings_okay.Name = "btnSettings_okay"
        Me.btnSettings_okay.Size = New System.Drawing.Size(110, 30)
        Me.btnSettings_okay.TabIndex = 0
        Me.btnSettings_okay.Text = "&Okay"
        '
        'grpSettings_personal
        '
        Me.grpSettings_personal.Controls.Add(Me.txtSettings_personal)
        Me.grpSettings_personal.Controls.Add(Me.rdoSettings_small_business)
        Me.grpSettings_personal.Controls.Add(Me.rdoSettings_personal)
        Me.grpSettings_personal.Location = New System.Drawing.Point(684, 100)
        Me.grpSettings_personal.Name = "grpSettings_personal"
        Me.grpSettings_personal.Size = New System.Drawing.Size(256, 140)
        Me.grpSettings_personal.TabIndex = 36
        Me.grpSettings_personal.TabStop = False
        Me.grpSettings_personal.Text = "Personal or Small Business?"
        '
        'txtSettings_personal
        '
        Me.txtSettings_personal.BackColor = System.Drawing.SystemColors.Window
        Me.txtSettings_personal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSettings_personal.Location = New System.Drawing.Point(6, 21)
        Me.txtSettings_personal.Multiline = True
        Me.txtSettings_personal.Name = "txtSettings_personal"
        Me.txtSettings_personal.ReadOnly = True
        Me.txtSettings_personal.Size = New System.Drawing.Size(244, 55)
        Me.txtSettings_personal.TabIndex = 2
        Me.txtSettings_personal.Text = "Personal."
        '
        'rdoSettings_small_business
        '
        Me.rdoSettings_small_business.AutoSize = True
        Me.rdoSettings_small_business.Location = New System.Drawing.Point(11, 116)
        Me.rdoSettings_small_business.Name = "rdoSettings_small_business"
        Me.rdoSettings_small_business.Size = New System.Drawing.Size(122, 18)
        Me.rdoSettings_small_business.TabIndex = 1
        Me.rdoSettings_small_business.TabStop = True
        Me.rdoSettings_small_business.Text = "Small business."
        Me.rdoSettings_small_business.UseVisualStyleBackColor = True
        '
        'rdoSettings_personal
        '
        Me.rdoSettings_personal.AutoSize = True
        Me.rdoSettings_personal.Location = New System.Drawing.Point(11, 92)
        Me.rdoSettings_personal.Name = "rdoSettings_personal"
        Me.rdoSettings_personal.Size = New System.Drawing.Size(84, 18)
        Me.rdoSettings_personal.TabIndex = 0
        Me.rdoSettings_personal.TabStop = True
        Me.rdoSettings_personal.Text = "Personal."
        Me.rdoSettings_personal.UseVisualStyleBackColor = True
        '
        'grpSettings_country
        '
        Me.grpSettings_country.Controls.Add(Me.lblSettings_system_date_format_value)
        Me.grpSettings_country.Controls.Add(Me.lblSettings_system_date_format)
        Me.grpSettings_country.Controls.Add(Me.lblSettings_system_country_value)
        Me.grpSettings_country.Controls.Add(Me.txtSettings_currency_format)
        Me.grpSettings_country.Controls.Add(Me.txtSettings_currency_symbol)
        Me.grpSettings_country.Controls.Add(Me.lblSettings_currency_format)
        Me.grpSettings_country.Controls.Add(Me.lblSettings_currency_symbol)
        Me.grpSettings_country.Controls.Add(Me.lblSettings_system_country)
        Me.grpSettings_country.Location = New System.Drawing.Point(334, 13)
        Me.grpSettings_country.Name = "grpSettings_country"
        Me.grpSettings_country.Size = New System.Drawing.Size(325, 128)
        Me.grpSettings_country.TabIndex = 36
        Me.grpSettings_country.TabStop = False
        Me.grpSettings_country.Text = "Regional settings and status:"
        '
        'lblSettings_system_date_format_value
        '
        Me.lblSettings_system_date_format_value.AutoSize = True
        Me.lblSettings_system_date_format_value.Location = New System.Drawing.Point(226, 44)
        Me.lblSettings_system_date_format_value.Name = "lblSettings_system_date_format_value"
        Me.lblSettings_system_date_format_value.Size = New System.Drawing.Size(41, 14)
        Me.lblSettings_system_date_format_value.TabIndex = 45
        Me.lblSettings_system_date_format_value.Text = "value"
        '
        'lblSettings_system_date_format
        '
        Me.lblSettings_system_date_format.AutoSize = True
        Me.lblSettings_system_date_format.Location = New System.Drawing.Point(8, 44)
        Me.lblSettings_system_date_format.Name = "lblSettings_system_date_format"
        Me.lblSettings_system_date_format.Size = New System.Drawing.Size(203, 14)
        Me.lblSettings_system_date_format.TabIndex = 44
        Me.lblSettings_system_date_format.Text = "Operating System date format:"
        '
        'lblSettings_system_country_value
        '
        Me.lblSettings_system_country_value.AutoSize = True
        Me.lblSettings_system_country_value.Location = New System.Drawing.Point(226, 22)
        Me.lblSettings_system_country_value.Name = "lblSettings_system_country_value"
        Me.lblSettings_system_country_value.Size = New System.Drawing.Size(41, 14)
        Me.lblSettings_system_country_value.TabIndex = 43
        Me.lblSettings_system_country_value.Text = "value"
        '
        'txtSettings_currency_format
        '
        Me.txtSettings_currency_format.Location = New System.Drawing.Point(164, 98)
        Me.txtSettings_currency_format.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSettings_currency_format.Name = "txtSettings_currency_format"
        Me.txtSettings_currency_format.Size = New System.Drawing.Size(154, 22)
        Me.txtSettings_currency_format.TabIndex = 35
        Me.txtSettings_currency_format.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSettings_currency_symbol
        '
        Me.txtSettings_currency_symbol.Location = New System.Drawing.Point(164, 71)
        Me.txtSettings_currency_symbol.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSettings_currency_symbol.Name = "txtSettings_currency_symbol"
        Me.txtSettings_currency_symbol.Size = New System.Drawing.Size(154, 22)
        Me.txtSettings_currency_symbol.TabIndex = 34
        '
        'lblSettings_currency_format
        '
        Me.lblSettings_currency_format.AutoSize = True
        Me.lblSettings_currency_format.Location = New System.Drawing.Point(8, 101)
        Me.lblSettings_currency_format.Name = "lblSettings_currency_format"
        Me.lblSettings_currency_format.Size = New System.Drawing.Size(113, 14)
        Me.lblSettings_currency_format.TabIndex = 3
        Me.lblSettings_currency_format.Text = "Currency format:"
        '
        'lblSettings_currency_symbol
        '
        Me.lblSettings_currency_symbol.AutoSize = True
        Me.lblSettings_currency_symbol.Location = New System.Drawing.Point(8, 74)
        Me.lblSettings_currency_symbol.Name = "lblSettings_currency_symbol"
        Me.lblSettings_currency_symbol.Size = New System.Drawing.Size(116, 14)
        Me.lblSettings_currency_symbol.TabIndex = 2
        Me.lblSettings_currency_symbol.Text = "Currency symbol:"
        '
        'lblSettings_system_country
        '
        Me.lblSettings_system_country.AutoSize = True
        Me.lblSettings_system_country.Location = New System.Drawing.Point(8, 22)
        Me.lblSettings_system_country.Name = "lblSettings_system_country"
        Me.lblSettings_system_country.Size = New System.Drawing.Size(176, 14)
        Me.lblSettings_system_country.TabIndex = 1
        Me.lblSettings_system_country.Text = "Operating System country:"
        '
        'grpSettings_new_fp_copy_previous
        '
        Me.grpSettings_new_fp_copy_previous.Controls.Add(Me.rdoSettings_new_fp_copy_from_previous)
        Me.grpSettings_new_fp_copy_previous.Controls.Add(Me.rdoSettings_new_fp_from_blank)
        Me.grpSettings_new_fp_copy_previous.Location = New System.Drawing.Point(684, 13)
        Me.grpSettings_new_fp_copy_previous.Name = "grpSettings_new_fp_copy_previous"
        Me.grpSettings_new_fp_copy_previous.Size = New System.Drawing.Size(256, 76)
        Me.grpSettings_new_fp_copy_previous.TabIndex = 35
        Me.grpSettings_new_fp_copy_previous.TabStop = False
        Me.grpSettings_new_fp_copy_previous.Text = "Start a new financial plan:"
        '
        'rdoSettings_new_fp_copy_from_previous
        '
        Me.rdoSettings_new_fp_copy_from_previous.AutoSize = True
        Me.rdoSettings_new_fp_copy_from_previous.Location = New System.Drawing.Point(11, 45)
        Me.rdoSettings_new_fp_copy_from_previous.Name = "rdoSettings_new_fp_copy_from_previous"
        Me.rdoSettings_new_fp_copy_from_previous.Size = New System.Drawing.Size(237, 18)
        Me.rdoSettings_new_fp_copy_from_previous.TabIndex = 1
        Me.rdoSettings_new_fp_copy_from_previous.TabStop = True
        Me.rdoSettings_new_fp_copy_from_previous.Text = "Copy from previous financial plan."
        Me.rdoSettings_new_fp_copy_from_previous.UseVisualStyleBackColor = True
        '
        'rdoSettings_new_fp_from_blank
        '
        Me.rdoSettings_new_fp_from_blank.AutoSize = True
        Me.rdoSettings_new_fp_from_blank.Location = New System.Drawing.Point(11, 21)
        Me.rdoSettings_new_fp_from_blank.Name = "rdoSettings_new_fp_from_blank"
        Me.rdoSettings_new_fp_from_blank.Size = New System.Drawing.Size(98, 18)
        Me.rdoSettings_new_fp_from_blank.TabIndex = 0
        Me.rdoSettings_new_fp_from_blank.TabStop = True
        Me.rdoSettings_new_fp_from_blank.Text = "From blank."
        Me.rdoSettings_new_fp_from_blank.UseVisualStyleBackColor = True
        '
        'grpSettings_speech_level
        '
        Me.grpSettings_speech_level.Controls.Add(Me.scrolSettings_speech)
        Me.grpSettings_speech_level.Controls.Add(Me.lblSettings_speech_level_result)
        Me.grpSettings_speech_level.Location = New System.Drawing.Point(5, 100)
        Me.grpSettings_speech_level.Name = "grpSettings_speech_level"
        Me.grpSettings_speech_level.Size = New System.Drawing.Size(305, 76)
        Me.grpSettings_speech_level.TabIndex = 34
        Me.grpSettings_speech_level.TabStop = False
        Me.grpSettings_speech_level.Text = "Speech level:"
        '
        'scrolSettings_speech
        '
        Me.scrolSettings_speech.LargeChange = 1
        Me.scrolSettings_speech.Location = New System.Drawing.Point(7, 18)
        Me.scrolSettings_speech.Maximum = 2
        Me.scrolSettings_speech.Name = "scrolSettings_speech"
        Me.scrolSettings_speech.Size = New System.Drawing.Size(295, 20)
        Me.scrolSettings_speech.TabIndex = 20
        '
        'lblSettings_speech_level_result
        '
        Me.lblSettings_speech_level_result.AutoSize = True
        Me.lblSettings_speech_level_result.Location = New System.Drawing.Point(10, 43)
        Me.lblSettings_speech_level_result.Name = "lblSettings_speech_level_result"
        Me.lblSettings_speech_level_result.Size = New System.Drawing.Size(49, 14)
        Me.lblSettings_speech_level_result.TabIndex = 27
        Me.lblSettings_speech_level_result.Text = "Label2"
        '
        'grpSettings_start_home
        '
        Me.grpSettings_start_home.Controls.Add(Me.rdoSettings_start_last_tab)
        Me.grpSettings_start_home.Controls.Add(Me.rdoSettings_start_home_tab)
        Me.grpSettings_start_home.Location = New System.Drawing.Point(5, 201)
        Me.grpSettings_start_home.Name = "grpSettings_start_home"
        Me.grpSettings_start_home.Size = New System.Drawing.Size(305, 76)
        Me.grpSettings_start_home.TabIndex = 33
        Me.grpSettings_start_home.TabStop = False
        Me.grpSettings_start_home.Text = "On start-up, show which tab?"
        '
        'rdoSettings_start_last_tab
        '
        Me.rdoSettings_start_last_tab.AutoSize = True
        Me.rdoSettings_start_last_tab.Location = New System.Drawing.Point(11, 45)
        Me.rdoSettings_start_last_tab.Name = "rdoSettings_start_last_tab"
        Me.rdoSettings_start_last_tab.Size = New System.Drawing.Size(148, 18)
        Me.rdoSettings_start_last_tab.TabIndex = 1
        Me.rdoSettings_start_last_tab.TabStop = True
        Me.rdoSettings_start_last_tab.Text = "The last tab I used."
        Me.rdoSettings_start_last_tab.UseVisualStyleBackColor = True
        '
        'rdoSettings_start_home_tab
        '
        Me.rdoSettings_start_home_tab.AutoSize = True
        Me.rdoSettings_start_home_tab.Location = New System.Drawing.Point(11, 21)
        Me.rdoSettings_start_home_tab.Name = "rdoSettings_start_home_tab"
        Me.rdoSettings_start_home_tab.Size = New System.Drawing.Size(90, 18)
        Me.rdoSettings_start_home_tab.TabIndex = 0
        Me.rdoSettings_start_home_tab.TabStop = True
        Me.rdoSettings_start_home_tab.Text = "Home tab."
        Me.rdoSettings_start_home_tab.UseVisualStyleBackColor = True
        '
        'grpSettings_error_reporting
        '
        Me.grpSettings_error_reporting.Controls.Add(Me.chkSettings_error_reporting)
        Me.grpSettings_error_reporting.Location = New System.Drawing.Point(5, 303)
        Me.grpSettings_error_reporting.Name = "grpSettings_error_reporting"
        Me.grpSettings_error_reporting.Size = New System.Drawing.Size(305, 49)
        Me.grpSettings_error_reporting.TabIndex = 31
        Me.grpSettings_error_reporting.TabStop = False
        Me.grpSettings_error_reporting.Text = "Error Reporting:"
        '
        'chkSettings_error_reporting
        '
        Me.chkSettings_error_reporting.AutoSize = True
        Me.chkSettings_error_reporting.Location = New System.Drawing.Point(6, 21)
        Me.chkSettings_error_reporting.Name = "chkSettings_error_reporting"
        Me.chkSettings_error_reporting.Size = New System.Drawing.Size(299, 18)
        Me.chkSettings_error_reporting.TabIndex = 0
        Me.chkSettings_error_reporting.Text = "Allow error reporting to GalnoTor Systems."
        Me.chkSettings_error_reporting.UseVisualStyleBackColor = True
        '
        'btnSettings_diagnostic
        '
        Me.btnSettings_diagnostic.Location = New System.Drawing.Point(970, 73)
        Me.btnSettings_diagnostic.Name = "btnSettings_diagnostic"
        Me.btnSettings_diagnostic.Size = New System.Drawing.Size(230, 25)
        Me.btnSettings_diagnostic.TabIndex = 26
        Me.btnSettings_diagnostic.Text = "Run &Diagnostic."
        Me.btnSettings_diagnostic.UseVisualStyleBackColor = True
        '
        'btnSettings_update_me
        '
        Me.btnSettings_update_me.Enabled = False
        Me.btnSettings_update_me.Location = New System.Drawing.Point(970, 42)
        Me.btnSettings_update_me.Name = "btnSettings_update_me"
        Me.btnSettings_update_me.Size = New System.Drawing.Size(230, 25)
        Me.btnSettings_update_me.TabIndex = 25
        Me.btnSettings_update_me.Text = "Update."
        Me.btnSettings_update_me.UseVisualStyleBackColor = True
        '
        'btnSettings_first_run_wizard
        '
        Me.btnSettings_first_run_wizard.Location = New System.Drawing.Point(970, 10)
        Me.btnSettings_first_run_wizard.Name = "btnSettings_first_run_wizard"
        Me.btnSettings_first_run_wizard.Size = New System.Drawing.Size(230, 25)
        Me.btnSettings_first_run_wizard.TabIndex = 23
        Me.btnSettings_first_run_wizard.Text = "Run First Run &wizard."
        Me.btnSettings_first_run_wizard.UseVisualStyleBackColor = True
        '
        'txtSettings_first_name
        '
        Me.txtSettings_first_name.Location = New System.Drawing.Point(93, 10)
        Me.txtSettings_first_name.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.txtSettings_first_name.Name = "txtSettings_first_name"
        Me.txtSettings_first_name.Size = New System.Drawing.Size(215, 22)
        Me.txtSettings_first_name.TabIndex = 18
        '
        'lblSettings_first_name
        '
        Me.lblSettings_first_name.AutoSize = True
        Me.lblSettings_first_name.Location = New System.Drawing.Point(5, 13)
        Me.lblSettings_first_name.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblSettings_first_name.Name = "lblSettings_first_name"
        Me.lblSettings_first_name.Size = New System.Drawing.Size(78, 14)
        Me.lblSettings_first_name.TabIndex = 17
        Me.lblSettings_first_name.Text = "&First name:"
        '
        'chkSettings_min_sys_tray
        '
        Me.chkSettings_min_sys_tray.AutoSize = True
        Me.chkSettings_min_sys_tray.Location = New System.Drawing.Point(9, 53)
        Me.chkSettings_min_sys_tray.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.chkSettings_min_sys_tray.Name = "chkSettings_min_sys_tray"
        Me.chkSettings_min_sys_tray.Size = New System.Drawing.Size(177, 18)
        Me.chkSettings_min_sys_tray.TabIndex = 19
        Me.chkSettings_min_sys_tray.Text = "&Minimise to system tray."
        Me.chkSettings_min_sys_tray.UseVisualStyleBackColor = True
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape5, Me.LineShape2, Me.LineShape3})
        Me.ShapeContainer2.Size = New System.Drawing.Size(1232, 497)
        Me.ShapeContainer2.TabIndex = 29
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape5
        '
        Me.LineShape5.Name = "LineShape5"
        Me.LineShape5.X1 = 959
        Me.LineShape5.X2 = 959
        Me.LineShape5.Y1 = 10
        Me.LineShape5.Y2 = 350
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 321
        Me.LineShape2.X2 = 321
        Me.LineShape2.Y1 = 10
        Me.LineShape2.Y2 = 350
        '
        'LineShape3
        '
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 671
        Me.LineShape3.X2 = 671
        Me.LineShape3.Y1 = 10
        Me.LineShape3.Y2 = 350
        '
        'tabSystem_information
        '
        Me.tabSystem_information.Controls.Add(Me.tabSystem_information_split_container)
        Me.tabSystem_information.Location = New System.Drawing.Point(4, 23)
        Me.tabSystem_information.Name = "tabSystem_information"
        Me.tabSystem_information.Size = New System.Drawing.Size(1232, 497)
        Me.tabSystem_information.TabIndex = 14
        Me.tabSystem_information.Text = "System Information"
        Me.tabSystem_information.UseVisualStyleBackColor = True
        '
        'tabSystem_information_split_container
        '
        Me.tabSystem_information_split_container.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabSystem_information_split_container.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSystem_information_split_container.Location = New System.Drawing.Point(0, 0)
        Me.tabSystem_information_split_container.Name = "tabSystem_information_split_container"
        '
        'tabSystem_information_split_container.Panel1
        '
        Me.tabSystem_information_split_container.Panel1.Controls.Add(Me.txtSystem_information_environment_dump)
        '
        'tabSystem_information_split_container.Panel2
        '
        Me.tabSystem_information_split_container.Panel2.Controls.Add(Me.lstvSystem_information)
        Me.tabSystem_information_split_container.Size = New System.Drawing.Size(1232, 497)
        Me.tabSystem_information_split_container.SplitterDistance = 745
        Me.tabSystem_information_split_container.TabIndex = 7
        '
        'txtSystem_information_environment_dump
        '
        Me.txtSystem_information_environment_dump.CausesValidation = False
        Me.txtSystem_information_environment_dump.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSystem_information_environment_dump.Location = New System.Drawing.Point(0, 0)
        Me.txtSystem_information_environment_dump.Multiline = True
        Me.txtSystem_information_environment_dump.Name = "txtSystem_information_environment_dump"
        Me.txtSystem_information_environment_dump.ReadOnly = True
        Me.txtSystem_information_environment_dump.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSystem_information_environment_dump.Size = New System.Drawing.Size(741, 493)
        Me.txtSystem_information_environment_dump.TabIndex = 5
        Me.txtSystem_information_environment_dump.Text = "txtSystem_information_environment_dump"
        Me.txtSystem_information_environment_dump.WordWrap = False
        '
        'lstvSystem_information
        '
        Me.lstvSystem_information.AllowColumnReorder = True
        Me.lstvSystem_information.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProperty, Me.colValue})
        Me.lstvSystem_information.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvSystem_information.FullRowSelect = True
        Me.lstvSystem_information.GridLines = True
        Me.lstvSystem_information.Location = New System.Drawing.Point(0, 0)
        Me.lstvSystem_information.MultiSelect = False
        Me.lstvSystem_information.Name = "lstvSystem_information"
        Me.lstvSystem_information.ShowGroups = False
        Me.lstvSystem_information.Size = New System.Drawing.Size(479, 493)
        Me.lstvSystem_information.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstvSystem_information.TabIndex = 2
        Me.lstvSystem_information.UseCompatibleStateImageBehavior = False
        Me.lstvSystem_information.View = System.Windows.Forms.View.Details
        '
        'colProperty
        '
        Me.colProperty.Text = "Property"
        Me.colProperty.Width = 200
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 100
        '
        'txtFRW
        '
        Me.txtFRW.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFRW.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFRW.Location = New System.Drawing.Point(3, 16)
        Me.txtFRW.Multiline = True
        Me.txtFRW.Name = "txtFRW"
        Me.txtFRW.ReadOnly = True
        Me.txtFRW.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFRW.Size = New System.Drawing.Size(489, 86)
        Me.txtFRW.TabIndex = 21
        '
        'btnFirst_run_back
        '
        Me.btnFirst_run_back.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirst_run_back.Location = New System.Drawing.Point(498, 15)
        Me.btnFirst_run_back.Name = "btnFirst_run_back"
        Me.btnFirst_run_back.Size = New System.Drawing.Size(103, 30)
        Me.btnFirst_run_back.TabIndex = 18
        Me.btnFirst_run_back.Text = "&Back"
        Me.btnFirst_run_back.UseVisualStyleBackColor = True
        '
        'btnFirst_run_cancel
        '
        Me.btnFirst_run_cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirst_run_cancel.Location = New System.Drawing.Point(498, 87)
        Me.btnFirst_run_cancel.Name = "btnFirst_run_cancel"
        Me.btnFirst_run_cancel.Size = New System.Drawing.Size(103, 30)
        Me.btnFirst_run_cancel.TabIndex = 17
        Me.btnFirst_run_cancel.Text = "&Cancel"
        Me.btnFirst_run_cancel.UseVisualStyleBackColor = True
        '
        'btnFirst_run_next
        '
        Me.btnFirst_run_next.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirst_run_next.Location = New System.Drawing.Point(498, 51)
        Me.btnFirst_run_next.Name = "btnFirst_run_next"
        Me.btnFirst_run_next.Size = New System.Drawing.Size(103, 30)
        Me.btnFirst_run_next.TabIndex = 16
        Me.btnFirst_run_next.Text = "&Next"
        Me.btnFirst_run_next.UseVisualStyleBackColor = True
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripLabel1.Text = "of {0}"
        Me.ToolStripLabel1.ToolTipText = "Total number of items"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.AccessibleName = "Position"
        Me.ToolStripTextBox1.AutoSize = False
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(57, 23)
        Me.ToolStripTextBox1.Text = "0"
        Me.ToolStripTextBox1.ToolTipText = "Current position"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 25)
        '
        'grpCon_help
        '
        Me.grpCon_help.Controls.Add(Me.txtCon_help)
        Me.grpCon_help.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCon_help.Location = New System.Drawing.Point(0, 0)
        Me.grpCon_help.Name = "grpCon_help"
        Me.grpCon_help.Size = New System.Drawing.Size(612, 139)
        Me.grpCon_help.TabIndex = 15
        Me.grpCon_help.TabStop = False
        Me.grpCon_help.Text = "Context Sensitive Help:"
        '
        'txtCon_help
        '
        Me.txtCon_help.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCon_help.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCon_help.Location = New System.Drawing.Point(7, 18)
        Me.txtCon_help.Multiline = True
        Me.txtCon_help.Name = "txtCon_help"
        Me.txtCon_help.ReadOnly = True
        Me.txtCon_help.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCon_help.Size = New System.Drawing.Size(602, 114)
        Me.txtCon_help.TabIndex = 0
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "Financier: financial planning."
        Me.NotifyIcon1.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'Financier_SetasideTableAdapter
        '
        Me.Financier_SetasideTableAdapter.ClearBeforeFill = True
        '
        'Financier_Fp_lineTableAdapter
        '
        Me.Financier_Fp_lineTableAdapter.ClearBeforeFill = True
        '
        'top_split_container
        '
        Me.top_split_container.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.top_split_container.Dock = System.Windows.Forms.DockStyle.Fill
        Me.top_split_container.Location = New System.Drawing.Point(0, 0)
        Me.top_split_container.Name = "top_split_container"
        '
        'top_split_container.Panel1
        '
        Me.top_split_container.Panel1.Controls.Add(Me.tabControl_top)
        '
        'top_split_container.Panel2
        '
        Me.top_split_container.Panel2.Controls.Add(Me.grpCon_help)
        Me.top_split_container.Size = New System.Drawing.Size(1244, 143)
        Me.top_split_container.SplitterDistance = 622
        Me.top_split_container.SplitterWidth = 6
        Me.top_split_container.TabIndex = 16
        '
        'tabControl_top
        '
        Me.tabControl_top.Controls.Add(Me.tabDialogue)
        Me.tabControl_top.Controls.Add(Me.tabFirst_run_wizard)
        Me.tabControl_top.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl_top.Location = New System.Drawing.Point(0, 0)
        Me.tabControl_top.Name = "tabControl_top"
        Me.tabControl_top.SelectedIndex = 0
        Me.tabControl_top.Size = New System.Drawing.Size(618, 139)
        Me.tabControl_top.TabIndex = 17
        '
        'tabDialogue
        '
        Me.tabDialogue.Controls.Add(Me.Top_dialogue_groupbox)
        Me.tabDialogue.Location = New System.Drawing.Point(4, 23)
        Me.tabDialogue.Name = "tabDialogue"
        Me.tabDialogue.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDialogue.Size = New System.Drawing.Size(610, 112)
        Me.tabDialogue.TabIndex = 0
        Me.tabDialogue.Text = "Dialogue"
        Me.tabDialogue.UseVisualStyleBackColor = True
        '
        'Top_dialogue_groupbox
        '
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_cancel_button)
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_okay_button)
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_txtPrompt)
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_PictureBox1)
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_txtResponse)
        Me.Top_dialogue_groupbox.Controls.Add(Me.Top_dialogue_cboResponse)
        Me.Top_dialogue_groupbox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Top_dialogue_groupbox.Location = New System.Drawing.Point(3, 3)
        Me.Top_dialogue_groupbox.Name = "Top_dialogue_groupbox"
        Me.Top_dialogue_groupbox.Size = New System.Drawing.Size(604, 106)
        Me.Top_dialogue_groupbox.TabIndex = 24
        Me.Top_dialogue_groupbox.TabStop = False
        Me.Top_dialogue_groupbox.Text = "Dialogue"
        '
        'Top_dialogue_cancel_button
        '
        Me.Top_dialogue_cancel_button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Top_dialogue_cancel_button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Top_dialogue_cancel_button.Location = New System.Drawing.Point(498, 76)
        Me.Top_dialogue_cancel_button.Margin = New System.Windows.Forms.Padding(4)
        Me.Top_dialogue_cancel_button.Name = "Top_dialogue_cancel_button"
        Me.Top_dialogue_cancel_button.Size = New System.Drawing.Size(106, 24)
        Me.Top_dialogue_cancel_button.TabIndex = 1
        Me.Top_dialogue_cancel_button.Text = "&Cancel"
        '
        'Top_dialogue_okay_button
        '
        Me.Top_dialogue_okay_button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Top_dialogue_okay_button.Location = New System.Drawing.Point(384, 76)
        Me.Top_dialogue_okay_button.Margin = New System.Windows.Forms.Padding(4)
        Me.Top_dialogue_okay_button.Name = "Top_dialogue_okay_button"
        Me.Top_dialogue_okay_button.Size = New System.Drawing.Size(106, 24)
        Me.Top_dialogue_okay_button.TabIndex = 0
        Me.Top_dialogue_okay_button.Text = "&Okay"
        '
        'Top_dialogue_txtPrompt
        '
        Me.Top_dialogue_txtPrompt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Top_dialogue_txtPrompt.CausesValidation = False
        Me.Top_dialogue_txtPrompt.Location = New System.Drawing.Point(92, 21)
        Me.Top_dialogue_txtPrompt.Multiline = True
        Me.Top_dialogue_txtPrompt.Name = "Top_dialogue_txtPrompt"
        Me.Top_dialogue_txtPrompt.ReadOnly = True
        Me.Top_dialogue_txtPrompt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Top_dialogue_txtPrompt.ShortcutsEnabled = False
        Me.Top_dialogue_txtPrompt.Size = New System.Drawing.Size(510, 22)
        Me.Top_dialogue_txtPrompt.TabIndex = 23
        Me.Top_dialogue_txtPrompt.TabStop = False
        '
        'Top_dialogue_PictureBox1
        '
        Me.Top_dialogue_PictureBox1.Image = My.Resources.Resources.Information
        Me.Top_dialogue_PictureBox1.Location = New System.Drawing.Point(6, 21)
        Me.Top_dialogue_PictureBox1.Name = "Top_dialogue_PictureBox1"
        Me.Top_dialogue_PictureBox1.Size = New System.Drawing.Size(80, 80)
        Me.Top_dialogue_PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Top_dialogue_PictureBox1.TabIndex = 27
        Me.Top_dialogue_PictureBox1.TabStop = False
        '
        'Top_dialogue_txtResponse
        '
        Me.Top_dialogue_txtResponse.AcceptsTab = True
        Me.Top_dialogue_txtResponse.AllowDrop = True
        Me.Top_dialogue_txtResponse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Top_dialogue_txtResponse.Location = New System.Drawing.Point(92, 49)
        Me.Top_dialogue_txtResponse.Name = "Top_dialogue_txtResponse"
        Me.Top_dialogue_txtResponse.Size = New System.Drawing.Size(510, 22)
        Me.Top_dialogue_txtResponse.TabIndex = 24
        '
        'Top_dialogue_cboResponse
        '
        Me.Top_dialogue_cboResponse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Top_dialogue_cboResponse.FormattingEnabled = True
        Me.Top_dialogue_cboResponse.Location = New System.Drawing.Point(92, 77)
        Me.Top_dialogue_cboResponse.Name = "Top_dialogue_cboResponse"
        Me.Top_dialogue_cboResponse.Size = New System.Drawing.Size(285, 22)
        Me.Top_dialogue_cboResponse.TabIndex = 25
        '
        'tabFirst_run_wizard
        '
        Me.tabFirst_run_wizard.Controls.Add(Me.grpFRW)
        Me.tabFirst_run_wizard.Location = New System.Drawing.Point(4, 22)
        Me.tabFirst_run_wizard.Name = "tabFirst_run_wizard"
        Me.tabFirst_run_wizard.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFirst_run_wizard.Size = New System.Drawing.Size(610, 113)
        Me.tabFirst_run_wizard.TabIndex = 1
        Me.tabFirst_run_wizard.Text = "First Run Wizard"
        Me.tabFirst_run_wizard.UseVisualStyleBackColor = True
        '
        'grpFRW
        '
        Me.grpFRW.Controls.Add(Me.txtFRW)
        Me.grpFRW.Controls.Add(Me.btnFirst_run_cancel)
        Me.grpFRW.Controls.Add(Me.btnFirst_run_back)
        Me.grpFRW.Controls.Add(Me.btnFirst_run_next)
        Me.grpFRW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFRW.Location = New System.Drawing.Point(3, 3)
        Me.grpFRW.Name = "grpFRW"
        Me.grpFRW.Size = New System.Drawing.Size(604, 107)
        Me.grpFRW.TabIndex = 22
        Me.grpFRW.TabStop = False
        Me.grpFRW.Text = "First Run Wizard:"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Add new"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Delete"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Move first"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Move previous"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Move next"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.RightToLeftAutoMirrorImage = True
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "Move last"
        '
        'frmMain_splitcontainer
        '
        Me.frmMain_splitcontainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.frmMain_splitcontainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frmMain_splitcontainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.frmMain_splitcontainer.Location = New System.Drawing.Point(0, 24)
        Me.frmMain_splitcontainer.Name = "frmMain_splitcontainer"
        Me.frmMain_splitcontainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'frmMain_splitcontainer.Panel1
        '
        Me.frmMain_splitcontainer.Panel1.Controls.Add(Me.top_split_container)
        '
        'frmMain_splitcontainer.Panel2
        '
        Me.frmMain_splitcontainer.Panel2.Controls.Add(Me.tabControl_main)
        Me.frmMain_splitcontainer.Size = New System.Drawing.Size(1244, 675)
        Me.frmMain_splitcontainer.SplitterDistance = 143
        Me.frmMain_splitcontainer.TabIndex = 18
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1244, 721)
        Me.Controls.Add(Me.frmMain_splitcontainer)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.staStatusStrip1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Financier. The financial planning programme."
        Me.staStatusStrip1.ResumeLayout(False)
        Me.staStatusStrip1.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.tabHome.ResumeLayout(False)
        Me.tabHome.PerformLayout()
        CType(Me.picHome_OBTELIO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFinPlan.ResumeLayout(False)
        Me.tabFinPlan.PerformLayout()
        Me.grpFp_recommendations.ResumeLayout(False)
        Me.grpFp_recommendations.PerformLayout()
        Me.grpFp.ResumeLayout(False)
        Me.grpFp.PerformLayout()
        CType(Me.BindingNavigator_FP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigator_FP.ResumeLayout(False)
        Me.BindingNavigator_FP.PerformLayout()
        CType(Me.FinancierFplineBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OBTELIO_memoryDataSet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSas.ResumeLayout(False)
        Me.grpSas_bas.ResumeLayout(False)
        Me.grpSas_bas.PerformLayout()
        Me.grpSas.ResumeLayout(False)
        Me.grpSas.PerformLayout()
        CType(Me.BindingNavigator_Sas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigator_Sas.ResumeLayout(False)
        Me.BindingNavigator_Sas.PerformLayout()
        CType(Me.FinancierSetasideBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControl_main.ResumeLayout(False)
        Me.tabAbout.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelAbout.ResumeLayout(False)
        Me.TableLayoutPanelAbout.PerformLayout()
        Me.tabDiagnostic.ResumeLayout(False)
        Me.tabDiagnostic.PerformLayout()
        Me.grpDiagnostic.ResumeLayout(False)
        Me.grpDiagnostic.PerformLayout()
        Me.tabPassword.ResumeLayout(False)
        Me.tabPassword.PerformLayout()
        Me.tabSettings.ResumeLayout(False)
        Me.tabSettings.PerformLayout()
        Me.grpSettings_registration_status.ResumeLayout(False)
        Me.grpSettings_personal.ResumeLayout(False)
        Me.grpSettings_personal.PerformLayout()
        Me.grpSettings_country.ResumeLayout(False)
        Me.grpSettings_country.PerformLayout()
        Me.grpSettings_new_fp_copy_previous.ResumeLayout(False)
        Me.grpSettings_new_fp_copy_previous.PerformLayout()
        Me.grpSettings_speech_level.ResumeLayout(False)
        Me.grpSettings_speech_level.PerformLayout()
        Me.grpSettings_start_home.ResumeLayout(False)
        Me.grpSettings_start_home.PerformLayout()
        Me.grpSettings_error_reporting.ResumeLayout(False)
        Me.grpSettings_error_reporting.PerformLayout()
        Me.tabSystem_information.ResumeLayout(False)
        Me.tabSystem_information_split_container.Panel1.ResumeLayout(False)
        Me.tabSystem_information_split_container.Panel1.PerformLayout()
        Me.tabSystem_information_split_container.Panel2.ResumeLayout(False)
        CType(Me.tabSystem_information_split_container, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSystem_information_split_container.ResumeLayout(False)
        Me.grpCon_help.ResumeLayout(False)
        Me.grpCon_help.PerformLayout()
        Me.top_split_container.Panel1.ResumeLayout(False)
        Me.top_split_container.Panel2.ResumeLayout(False)
        CType(Me.top_split_container, System.ComponentModel.ISupportInitialize).EndInit()
        Me.top_split_container.ResumeLayout(False)
        Me.tabControl_top.ResumeLayout(False)
        Me.tabDialogue.ResumeLayout(False)
        Me.Top_dialogue_groupbox.ResumeLayout(False)
        Me.Top_dialogue_groupbox.PerformLayout()
        CType(Me.Top_dialogue_PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFirst_run_wizard.ResumeLayout(False)
        Me.grpFRW.ResumeLayout(False)
        Me.grpFRW.PerformLayout()
        Me.frmMain_splitcontainer.Panel1.ResumeLayout(False)
        Me.frmMain_splitcontainer.Panel2.ResumeLayout(False)
        CType(Me.frmMain_splitcontainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmMain_splitcontainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
