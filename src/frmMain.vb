' Declares the fields behind the main window: a menu strip and status strip, two tab controls with
' tab pages for the financial plan, set-asides, settings, about, password, system information,
' diagnostics, dialogue and first-run wizard, and the typed data set, table adapters, binding
' sources and binding navigators that can feed two data grids. Almost every field is Friend
' WithEvents, so code in the same assembly can reach it and a method of this class can handle its
' events with a Handles clause. Data can travel from a table adapter into a table of
' OBTELIO_memoryDataSet, through a BindingSource, and out to a DataGridView and a
' BindingNavigator. Option Strict On forbids implicit narrowing and late binding, so any number
' read from a TextBox here needs an explicit conversion of its String Text.
Option Explicit On
Option Strict On


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-control components as an IContainer, which is IDisposable, so what is added to it
    ''' can be disposed together with it. Unlike the control fields it is Private and not
    ''' WithEvents, so no Handles clause can name it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new instance to one detaches every
    ''' Handles-bound handler from the old object and attaches it to the new one.
    ''' </summary>
    Friend WithEvents staStatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Root of the menu; the ToolStripSeparator fields in this group only divide items visually.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A tab page becomes visible to the user only after it is added to a TabControl's TabPages,
    ''' and switching to one in code means setting that control's SelectedTab to one of these
    ''' fields.
    ''' </summary>
    Friend WithEvents tabHome As System.Windows.Forms.TabPage
    Friend WithEvents tabFinPlan As System.Windows.Forms.TabPage
    Friend WithEvents btnFp_new_fp As System.Windows.Forms.Button
    ''' <summary>
    ''' A DateTimePicker's Value is a DateTime and cannot hold Nothing, so code reading it always
    ''' gets some date even when the user has picked none.
    ''' </summary>
    Friend WithEvents DateTimePicker_FP As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpFp As System.Windows.Forms.GroupBox
    Friend WithEvents lblFP_bank_account As System.Windows.Forms.Label
    ''' <summary>
    ''' When nothing is chosen, SelectedIndex is -1 and SelectedItem is Nothing, so code reading
    ''' this combo box or cboFp_week_ending must handle that case before using the selection.
    ''' </summary>
    Friend WithEvents cboFP_bank_accounts As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The Fp text boxes expose their values as String; under Option Strict any sum such as income
    ''' plus receivables minus payables needs explicit parsing. Decimal.Parse throws on empty or
    ''' non-numeric text such as "", while Decimal.TryParse returns False and yields zero.
    ''' </summary>
    Friend WithEvents txtFp_bank_account_balance As System.Windows.Forms.TextBox
    Friend WithEvents txtFp_remainder_value As System.Windows.Forms.TextBox
    Friend WithEvents txtFp_total_value As System.Windows.Forms.TextBox
    Friend WithEvents lblFp_remainder As System.Windows.Forms.Label
    Friend WithEvents lblFp_total As System.Windows.Forms.Label
    Friend WithEvents lblFp_accpay As System.Windows.Forms.Label
    Friend WithEvents lblFp_income As System.Windows.Forms.Label
    Friend WithEvents lblFp_accrec As System.Windows.Forms.Label
    Friend WithEvents txtFp_income As System.Windows.Forms.TextBox
    Friend WithEvents txtFp_accpay As System.Windows.Forms.TextBox
    Friend WithEvents txtFp_accrec As System.Windows.Forms.TextBox
    Friend WithEvents cboFp_week_ending As System.Windows.Forms.ComboBox
    Friend WithEvents btnFp_save As System.Windows.Forms.Button
    Friend WithEvents btnFp_cancel As System.Windows.Forms.Button
    ''' <summary>
    ''' Set-aside controls; the balance text box follows the same String-to-number rule as the
    ''' financial plan text boxes.
    ''' </summary>
    Friend WithEvents tabSas As System.Windows.Forms.TabPage
    Friend WithEvents grpSas As System.Windows.Forms.GroupBox
    Friend WithEvents btnSas_save As System.Windows.Forms.Button
    Friend WithEvents btnSas_cancel As System.Windows.Forms.Button
    Friend WithEvents grpSas_bas As System.Windows.Forms.GroupBox
    Friend WithEvents btnSas_edit_bank_account_name As System.Windows.Forms.Button
    Friend WithEvents txtSas_bank_account_balance As System.Windows.Forms.TextBox
    Friend WithEvents cboSas_bank_accounts As System.Windows.Forms.ComboBox
    Friend WithEvents lblSas_updated As System.Windows.Forms.Label
    ''' <summary>
    ''' Parent tab control for the main work areas; which page is shown comes from its SelectedTab
    ''' or SelectedIndex.
    ''' </summary>
    Friend WithEvents tabControl_main As System.Windows.Forms.TabControl
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picHome_OBTELIO As System.Windows.Forms.PictureBox
    Friend WithEvents lblHome_OBTELIO As System.Windows.Forms.Label
    Friend WithEvents lblHome_brought As System.Windows.Forms.Label
    Friend WithEvents lblFP_lines As System.Windows.Forms.Label
    Friend WithEvents tabSettings As System.Windows.Forms.TabPage
    Friend WithEvents tabAbout As System.Windows.Forms.TabPage
    ''' <summary>
    ''' A scroll bar can only be dragged by the user up to Maximum minus LargeChange plus one; with
    ''' Maximum 100 and LargeChange 10 the highest value reachable that way is 91, though code may
    ''' set any value up to Maximum.
    ''' </summary>
    Friend WithEvents scrolSettings_speech As System.Windows.Forms.HScrollBar
    Friend WithEvents txtSettings_first_name As System.Windows.Forms.TextBox
    Friend WithEvents lblSettings_first_name As System.Windows.Forms.Label
    ''' <summary>
    ''' Checked is a Boolean, so this option has exactly two states unless ThreeState is enabled, in
    ''' which case CheckState also allows Indeterminate.
    ''' </summary>
    Friend WithEvents chkSettings_min_sys_tray As System.Windows.Forms.CheckBox
    Friend WithEvents btnSettings_okay As System.Windows.Forms.Button
    Friend WithEvents btnSettings_cancel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanelAbout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblAbout_product_name As System.Windows.Forms.Label
    Friend WithEvents lblAbout_version As System.Windows.Forms.Label
    Friend WithEvents txtAbout_description As System.Windows.Forms.TextBox
    ''' <summary>
    ''' LinkLabel raises LinkClicked rather than only Click when its link text is activated, so
    ''' handlers for these links must handle that event.
    ''' </summary>
    Friend WithEvents lblAbout_web_link As System.Windows.Forms.LinkLabel
    Friend WithEvents EnterRegistrationCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabPassword As System.Windows.Forms.TabPage
    Friend WithEvents btnPw_okay As System.Windows.Forms.Button
    Friend WithEvents btnPw_cancel As System.Windows.Forms.Button
    ''' <summary>
    ''' Whether typed characters are masked depends on PasswordChar or UseSystemPasswordChar; a
    ''' plain TextBox shows its text as typed.
    ''' </summary>
    Friend WithEvents txtPw_password As System.Windows.Forms.TextBox
    Friend WithEvents txtPw_username As System.Windows.Forms.TextBox
    Friend WithEvents lblPw_password As System.Windows.Forms.Label
    Friend WithEvents lblPw_username As System.Windows.Forms.Label
    Friend WithEvents lblPw_heading As System.Windows.Forms.Label
    Friend WithEvents btnSettings_first_run_wizard As System.Windows.Forms.Button
    Friend WithEvents btnSettings_diagnostic As System.Windows.Forms.Button
    Friend WithEvents btnSettings_update_me As System.Windows.Forms.Button
    Friend WithEvents AdministratorLoginToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAbout_okay As System.Windows.Forms.Button
    Friend WithEvents btnFirst_run_back As System.Windows.Forms.Button
    Friend WithEvents btnFirst_run_cancel As System.Windows.Forms.Button
    Friend WithEvents btnFirst_run_next As System.Windows.Forms.Button
    Friend WithEvents txtFRW As System.Windows.Forms.TextBox
    Friend WithEvents grpCon_help As System.Windows.Forms.GroupBox
    Friend WithEvents txtCon_help As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A second navigator whose items carry generic names; its buttons move nothing until its
    ''' BindingSource property points at a binding source.
    ''' </summary>
    Friend WithEvents BindingNavigatorFP1 As System.Windows.Forms.BindingNavigator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblFp_bank_account_balance As System.Windows.Forms.Label
    ''' <summary>
    ''' LineShape objects from Microsoft.VisualBasic.PowerPacks draw only inside a ShapeContainer,
    ''' which is why ShapeContainer fields sit beside the LineShape fields, and the PowerPacks
    ''' assembly must be referenced for these types to resolve.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents FirstRunWizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFp_save_status As System.Windows.Forms.Label
    Friend WithEvents btnFp_activate As System.Windows.Forms.Button
    Friend WithEvents lblSettings_speech_level_result As System.Windows.Forms.Label
    Friend WithEvents btnSettings_enter_registration_code As System.Windows.Forms.Button
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents grpSettings_error_reporting As System.Windows.Forms.GroupBox
    Friend WithEvents chkSettings_error_reporting As System.Windows.Forms.CheckBox
    Friend WithEvents lblFp_activation_status As System.Windows.Forms.Label
    Friend WithEvents txtHome_description As System.Windows.Forms.TextBox
    Friend WithEvents btnSettings_request_registration As System.Windows.Forms.Button
    ''' <summary>
    ''' Radio buttons exclude each other only when they share a parent container, so each pair such
    ''' as start-last-tab and start-home-tab stays mutually exclusive only while both sit in the
    ''' same group box.
    ''' </summary>
    Friend WithEvents grpSettings_start_home As System.Windows.Forms.GroupBox
    Friend WithEvents rdoSettings_start_last_tab As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSettings_start_home_tab As System.Windows.Forms.RadioButton
    Friend WithEvents grpSettings_speech_level As System.Windows.Forms.GroupBox
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape4 As Microsoft.VisualBasic.PowerPacks.LineShape
    ''' <summary>
    ''' Grid for financial plan lines; its columns are the FP_ column fields declared further down.
    ''' </summary>
    Friend WithEvents dgvFP As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Typed data set whose tables hold the rows in memory; a table adapter's Fill loads rows into
    ''' a table and its Update writes added, changed and deleted rows back.
    ''' </summary>
    Friend WithEvents OBTELIO_memoryDataSet As Financier.OBTELIO_memoryDataSet
    ''' <summary>
    ''' A BindingSource sits between a data table and the controls bound to it, relaying the current
    ''' position so a grid and a navigator stay on the same row.
    ''' </summary>
    Friend WithEvents FinancierSetasideBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Financier_SetasideTableAdapter As Financier.OBTELIO_memoryDataSetTableAdapters.Financier_SetasideTableAdapter
    Friend WithEvents FinancierFplineBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Financier_Fp_lineTableAdapter As Financier.OBTELIO_memoryDataSetTableAdapters.Financier_Fp_lineTableAdapter
    ''' <summary>
    ''' These items match the standard slots of a BindingNavigator (AddNewItem, CountItem,
    ''' DeleteItem, MoveFirstItem, MovePreviousItem, PositionItem, MoveNextItem, MoveLastItem); once
    ''' assigned to those slots, adding or deleting acts on the navigator's BindingSource.
    ''' </summary>
    Friend WithEvents BindingNavigator_FP As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigator_FP_AddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_CountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigator_FP_DeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_MoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_MovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_Separator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigator_FP_PositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigator_FP_Separator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigator_FP_MoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_MoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_FP_Separator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dgvSas As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Navigator for the set-aside grid, with the same standard item slots as BindingNavigator_FP.
    ''' </summary>
    Friend WithEvents BindingNavigator_Sas As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigator_Sas_AddNewItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_CountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigator_Sas_DeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_MoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_MovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_Separator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigator_Sas_PositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigator_Sas_Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigator_Sas_MoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_MoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigator_Sas_Separator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Grid columns without an FP_ or Sas_ prefix; which grid holds them is set where the columns
    ''' are added, not here.
    ''' </summary>
    Friend WithEvents IDDataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SetasideIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BalanceDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The tray icon appears in the notification area only while its Visible property is True and
    ''' it has an Icon assigned.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ItemDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabSystem_information As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Split container for the system information page, dividing a free-text dump from a property
    ''' list.
    ''' </summary>
    Friend WithEvents tabSystem_information_split_container As System.Windows.Forms.SplitContainer
    Friend WithEvents txtSystem_information_environment_dump As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The ListView shows colProperty and colValue as columns only in Details view; each row's
    ''' value goes in a SubItem beside the property text.
    ''' </summary>
    Friend WithEvents lstvSystem_information As System.Windows.Forms.ListView
    Friend WithEvents colProperty As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpSettings_new_fp_copy_previous As System.Windows.Forms.GroupBox
    Friend WithEvents rdoSettings_new_fp_copy_from_previous As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSettings_new_fp_from_blank As System.Windows.Forms.RadioButton
    Friend WithEvents btnFp_start As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds the top dialogue controls, which offer both a TextBox and a ComboBox for the user's
    ''' response, so code reading a response must know which of the two is in use.
    ''' </summary>
    Friend WithEvents top_split_container As System.Windows.Forms.SplitContainer
    Friend WithEvents Top_dialogue_groupbox As System.Windows.Forms.GroupBox
    Friend WithEvents Top_dialogue_PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Top_dialogue_txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents Top_dialogue_okay_button As System.Windows.Forms.Button
    Friend WithEvents Top_dialogue_cancel_button As System.Windows.Forms.Button
    Friend WithEvents Top_dialogue_txtPrompt As System.Windows.Forms.TextBox
    Friend WithEvents Top_dialogue_cboResponse As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Setting Value outside the range Minimum to Maximum throws ArgumentOutOfRangeException, so
    ''' with Minimum 0 and Maximum 100, setting 101 fails rather than clamping.
    ''' </summary>
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblFP_Choose_existing As System.Windows.Forms.Label
    Friend WithEvents grpSettings_country As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Currency format and symbol arrive as free text, so any code applying them to numbers must
    ''' cope with empty or malformed entries.
    ''' </summary>
    Friend WithEvents txtSettings_currency_format As System.Windows.Forms.TextBox
    Friend WithEvents txtSettings_currency_symbol As System.Windows.Forms.TextBox
    Friend WithEvents lblSettings_currency_format As System.Windows.Forms.Label
    Friend WithEvents lblSettings_currency_symbol As System.Windows.Forms.Label
    Friend WithEvents lblSettings_system_country As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Recommendations shown as text; a TextBox needs Multiline set to show more than one line.
    ''' </summary>
    Friend WithEvents grpFp_recommendations As System.Windows.Forms.GroupBox
    Friend WithEvents txtFp_recommendations As System.Windows.Forms.TextBox
    Friend WithEvents grpSettings_personal As System.Windows.Forms.GroupBox
    Friend WithEvents rdoSettings_small_business As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSettings_personal As System.Windows.Forms.RadioButton
    Friend WithEvents txtSettings_personal As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Second tab control, holding the dialogue and first-run wizard pages declared next.
    ''' </summary>
    Friend WithEvents tabControl_top As System.Windows.Forms.TabControl
    Friend WithEvents tabDialogue As System.Windows.Forms.TabPage
    Friend WithEvents tabFirst_run_wizard As System.Windows.Forms.TabPage
    Friend WithEvents grpFRW As System.Windows.Forms.GroupBox
    Friend WithEvents frmMain_splitcontainer As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Diagnostic page controls: action buttons, two machine-type check boxes, a results text box
    ''' and labels for last check, memory check, first run, environment dump and run count.
    ''' </summary>
    Friend WithEvents tabDiagnostic As System.Windows.Forms.TabPage
    Friend WithEvents btnDiagnostic_clear_results As System.Windows.Forms.Button
    Friend WithEvents lblDiagnostic_actions As System.Windows.Forms.Label
    Friend WithEvents btnDiagnostic_check_all As System.Windows.Forms.Button
    Friend WithEvents btnDiagnostic_check_memory_structure As System.Windows.Forms.Button
    Friend WithEvents btnDiagnostic_first_run As System.Windows.Forms.Button
    Friend WithEvents btnDiagnostic_environment_dump As System.Windows.Forms.Button
    Friend WithEvents grpDiagnostic As System.Windows.Forms.GroupBox
    Friend WithEvents chkDiagnostic_testing_machine As System.Windows.Forms.CheckBox
    Friend WithEvents chkDiagnostic_development_machine As System.Windows.Forms.CheckBox
    Friend WithEvents lblDiagnostic_results As System.Windows.Forms.Label
    Friend WithEvents txtDiagnostic_result As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Value labels showing system country and date format beside their caption labels.
    ''' </summary>
    Friend WithEvents lblSettings_system_country_value As System.Windows.Forms.Label
    Friend WithEvents lblSettings_system_date_format_value As System.Windows.Forms.Label
    Friend WithEvents lblSettings_system_date_format As System.Windows.Forms.Label
    Friend WithEvents lblDiagnostic_last_checked As System.Windows.Forms.Label
    Friend WithEvents lblDiagnostic_memory_check As System.Windows.Forms.Label
    Friend WithEvents lblDiagnostic_first_run As System.Windows.Forms.Label
    Friend WithEvents lblDiagnostic_env_dump As System.Windows.Forms.Label
    Friend WithEvents lblDiagnostic_run_count As System.Windows.Forms.Label
    ''' <summary>
    ''' Registration status shown as a label inside its own group box.
    ''' </summary>
    Friend WithEvents grpSettings_registration_status As System.Windows.Forms.GroupBox
    Friend WithEvents lblSettings_registration_status As System.Windows.Forms.Label
    Friend WithEvents LineShape5 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents txtAbout_copyright As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These two fields use the unqualified LinkLabel type, which resolves only through an imported
    ''' System.Windows.Forms namespace, since the file itself has no Imports statement.
    ''' </summary>
    Friend WithEvents lblAbout_support_web_page_link As LinkLabel
    Friend WithEvents lblAbout_email_support_link As LinkLabel
    ''' <summary>
    ''' Set-aside grid columns; the reserve column is a DataGridViewCheckBoxColumn, so its cells
    ''' hold check states rather than text.
    ''' </summary>
    Friend WithEvents Sas_IdDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_Bank_accountIdDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_AmountDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_NoteDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_UpdatedDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sas_ReserveDataGridViewColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents txtAbout_OBTELIO_description As System.Windows.Forms.TextBox
    Friend WithEvents FP_IdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_Item_DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_FPIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_CreditorDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_DescriptionDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Despite its name this is a DataGridViewComboBoxColumn: a cell value that matches none of its
    ''' items makes the grid raise DataError when the cell is formatted.
    ''' </summary>
    Friend WithEvents FP_PaymentTypeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewComboBoxColumn
    ''' <summary>
    ''' Two amount columns sit side by side, so code totalling the plan must pick the intended one
    ''' by field, not by position.
    ''' </summary>
    Friend WithEvents FP_Fp1amountDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_AmountDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FP_NoteDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSettings_repeat_last_announcement As System.Windows.Forms.Button
    ''' <summary>
    ''' PrintDocument raises PrintPage once per page; a handler must set HasMorePages to True to get
    ''' another page, otherwise printing stops after the current one.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Declared with no bounds, so the array is Nothing until a new array is assigned or ReDim
    ''' runs, and any loop over it must check for Nothing first.
    ''' </summary>
    Private mRecommendations() As String
End Class
