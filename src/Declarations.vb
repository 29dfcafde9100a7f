' Declares the program-wide data for the banking, budgeting and financial-plan areas, and holds it
' in module-level globals. Some structures hold only constants, read through the type name.
' Others, such as udtBAS, udtFinancial_plan and udtSetasides, each pair a udtDatabase_oledb with
' the working values for their area. The globals at the end hold the single shared instance of
' each structure, so routines anywhere in the program read and write the same state. Several
' structures carry an Initialised flag that starts False until a routine fills the instance.
Imports System.Text.RegularExpressions
Imports Financier.Declarations_common

Public Module Declarations
    ''' <summary>
    ''' The module's version is recorded as a Date constant rather than as a version number.
    ''' </summary>
    Public Const cDeclarations_version As Date = #2/14/2022#

#Region "Data structures"
    ''' <summary>
    ''' Every member is Const, so nothing is stored per instance; callers read values as
    ''' udtgApplication_subroutine_names.Member without creating the structure.
    ''' </summary>
    Public Structure udtgApplication_subroutine_names
#Region "Banking"
        ''' <summary>
        ''' A Const declared without As takes its type from the literal, so this is a String like
        ''' the explicitly typed FP_insert_sample below.
        ''' </summary>
        Public Const Bank_account_insert_sample = "Bank account insert sample"
#End Region

#Region "Budgeting"
        Public Const Set_aside_insert_sample = "Set aside insert sample"
        Public Const FP_insert_sample As String = "Financial plan insert sample"
#End Region

#Region "Data fix"
        Public Const Data_fix_Financier_tabDisb_to_Financier_tabExpenses = "Data fix Financier_tabDisb to Financier_tabExpenses"
        Public Const Data_fix_Fp_line_Item_to_Fp_line_Item_ = "Data fix Fp_line_Item to Fp_line_Item_"
#End Region

#Region "Private interface"
        Public Const Sentence_case_fn = "Sentence case fn"
#End Region

#Region "Public interface"
        Public Const Filter_preparation = "Filter preparation"
        Public Const Mfilter_clear = "Mfilter clear"
        Public Const Bank_accounts_list_load = "Bank accounts list load"
        ''' <summary>
        ''' Names in this group that end in _Click or _SelectedIndexChanged keep the handler's
        ''' identifier as their text, while the others are spaced wording.
        ''' </summary>
        Public Const cboFp_week_ending_SelectedIndexChanged = "cboFp_week_ending_SelectedIndexChanged"
        Public Const cboFp_bank_accounts_SelectedIndexChanged = "cboFp_bank_accounts_SelectedIndexChanged"
        Public Const btnFp_new_fp_Click = "btnFp_new_fp_Click"
        Public Const btnFP_start_Click = "btnFP_start_Click"
        Public Const cboFP_week_ending_fill = "cboFP week ending fill"
        Public Const dgvFP_load_refresh = "dgvFP load refresh"
        Public Const btnFp_activate_Click = "btnFp_activate_Click"
#End Region

#Region "Financial_plan"
        Public Const Financial_plan_wizard = "Financial plan wizard"
        Public Const Financial_plan_state_check = "Financial plan state check"
        Public Const Financial_plan_total_set = "Financial plan total set"
        Public Const Financial_plan_upsert = "Financial plan upsert"
        Public Const Financial_plan_remainder_set = "Financial plan remainder set"
        Public Const Financial_plan_button_status_set = "Financial plan button status set"
        Public Const Financial_plan_activated_status_set = "Financial plan activated status set"
        Public Const Financial_plan_save = "Financial plan save"
        Public Const Financial_plan_recommendations_set = "Financial plan set recommendations"
#End Region

#Region "udtCon_help_use_only"
        Public Const btnSas_edit_bank_account_name_Click = "btnSas_edit_bank_account_name_Click"
        Public Const cboSas_bank_accounts_SelectedIndexChanged = "cboSas_bank_accounts_SelectedIndexChanged"
#End Region

#Region "udtSetasides"
        Public Const Set_asides_load = "Set asides load"
        Public Const dgvSas_clear = "dgvSas Clear"
        Public Const Set_setasides_total_difference = "Set setasides total difference"
        Public Const Set_asides_save = "Set asides save"
#End Region
    End Structure

    ''' <summary>
    ''' This structure mixes shared Const texts with instance fields, and only the instance fields
    ''' (Initialised, Automatically_added) live in gStandard_texts.
    ''' </summary>
    Public Structure udtgStandard_texts
#Region "Bank_account_editor_form"
        Public Initialised As Boolean 'Whether job has called a sub which fills this structure
        Public Const Add_bank_account As String = "Add bank account"
        Public Const New_bank_account As String = "New bank account"
        Public Const Activated As String = "(Activated)."
        ''' <summary>
        ''' This is not Const, so it holds Nothing until some routine assigns its text at run time.
        ''' </summary>
        Public Automatically_added As String
        Public Const Backbills As String = "Backbills"
        Public Const Building_fund As String = "Building fund"
        Public Const Reserve As String = "Reserve"
        Public Const Local_amount As String = "Local_amount"
        Public Const Date_2000_first_Sunday As Date = #1/2/2000#
        Public Const Date_2000_second_Sunday As Date = #1/9/2000#
#End Region
    End Structure

    ''' <summary>
    ''' Null is the first member and so has the value 0, which is also the default of an unset field
    ''' of this enum type.
    ''' </summary>
    Public Enum enumDialogue_combobox_items
        Null
        Audit_categories
        Organisations
    End Enum

    ''' <summary>
    ''' The first step is fixed at 0 and each later member counts up by one, so S1_Date = 1 through
    ''' S7_Activate = 7.
    ''' </summary>
    Public Enum enumFinancial_planning_wizard_steps
        '@EnumZero
        S0_Zero = 0
        S1_Date
        S2_Bank_account_balance
        S3_Income
        S4_Accounts_receivable 'Due from others
        S5_Accounts_payable 'Due to group members
        S6_Financial_planning_lines
        S7_Activate
    End Enum

    ''' <summary>
    ''' Db carries the database connection, command and dataset for bank-account work, kept apart
    ''' from the plan's and set-asides' own Db fields.
    ''' </summary>
    Public Structure udtBAS

        '@DataSet
        Public Db As udtDatabase_oledb

        '@AccountChoice
        Public Account_id As Integer
        Public Account_name As String
        Public Const Account_sample_name As String = "Sample bank account"
        ''' <summary>
        ''' Decimal holds base-ten amounts exactly, so cents add up without the rounding drift a
        ''' Double can show.
        ''' </summary>
        Public Account_balance As Decimal 'Not Doubles as only used for money

        '@
        Public Accounts_changed As Boolean
        Public Accounts_updated As Date
        Public Previous_name As String

        '@Startup
        Public Default_table_name As String
    End Structure

    Public Structure udtCon_help_uncommon
        Public Fp_default As String
        ''' <summary>
        ''' This array is Nothing until it is dimensioned, so indexing it before loading raises an
        ''' error.
        ''' </summary>
        Public Sas_default() As String
        Public Sas_edit_account_name As String

        '@
        Public Initialised As Boolean
    End Structure

    ''' <summary>
    ''' The wizard position, totals and flags for the plan currently shown all live in the one
    ''' shared gFp instance.
    ''' </summary>
    Public Structure udtFinancial_plan

        '@DataSet
        Public Db As udtDatabase_oledb

        '@RecordChoice
        Public Fp_id As Integer
        Public Fp_new_fp As Boolean

        '@Period
        Public Fp_date As Date

        '@
        Public Fp_bank_balance As Decimal
        ''' <summary>
        ''' Bank balance, income, receivables and payables are Decimal, matching Account_balance in
        ''' udtBAS.
        ''' </summary>
        Public Fp_income As Decimal
        Public Fp_accrec As Decimal
        Public Fp_accpay As Decimal

        '@TotalLines
        Public Fp_total As Decimal

        '@
        Public Fp_activated As Boolean

        Public Fp_changed As Boolean
        Public Fp_exists As Boolean 'Equates to scalar query for value
        Public Fp_okay_to_activate As Boolean
        Public Fp_staff_pay As Boolean
        Public Fp_saving_ip As Boolean

        '@Cell_contents
        Public Fp_line As udtFp_line

        '@Layout
        Public Default_table_name As String
        Public Week_ending_last As Integer
        Public Week_ending_highest As Date

        '@Wizard
        Public Wizard_step As enumFinancial_planning_wizard_steps
        ''' <summary>
        ''' Wizard_max equals the value of S7_Activate, so a step counter running from 0 to
        ''' Wizard_max covers every enum step.
        ''' </summary>
        Public Const Wizard_max As Integer = 7

        'Miscellaneous
        Public Initialised As Boolean   'Whether job has called a form sub which fills this structure
    End Structure

    ''' <summary>
    ''' One value of this structure describes a single plan line, and udtFinancial_plan embeds it as
    ''' Fp_line.
    ''' </summary>
    Public Structure udtFp_line
        Public Id As Integer
        Public Number As Integer
        ''' <summary>
        ''' Amount is a Double while the plan totals are Decimal, so combining a line amount with
        ''' Fp_total needs a type conversion.
        ''' </summary>
        Public Amount As Double
        Public Creditor As String
        Public Description As String
        Public Reserve As Boolean
        Public Payment_type As String
        Public Note As String
        Public Recommendation As String
        Public First_recommendation As String
    End Structure

    Public Structure udtPayment_types
        Public Const Cash As String = "Cash"
        Public Const Direct_payment As String = "Direct payment"
        Public Const Direct_payment_num As Integer = 7 'Selected to save screen space
        Public Const Inter_account_transfer As String = "Inter-account transfer"
        Public Const AmEx As String = "AmEx"
        Public Const MasterCard As String = "MasterCard"
        Public Const Visa As String = "Visa"
        Public Const Visa_num As Integer = 3
        Public Const Telegraphic_transfer As String = "Telegraphic_transfer"
        Public Const Set_aside As String = "Set-aside"
        Public Const From_set_aside As String = "From set-aside"
    End Structure

    ''' <summary>
    ''' Sas_id, Sas_name, Sas_balance and Sas_note are arrays that stay Nothing until they are
    ''' sized, so they must be loaded before use.
    ''' </summary>
    Public Structure udtSetasides

        '@DataSet
        Public Db As udtDatabase_oledb

        Public Sas_id() As Integer
        Public Sas_name() As String
        Public Sas_balance() As Decimal
        Public Sas_note() As String
        Public Sas_changed As Boolean
        Public Sas_total As Decimal
        Public Sas_reserve_id As Integer

        '@Startup
        Public Default_table_name As String

        '@Deletion
        Public Row_being_deleted As Integer

        '@
        Public Initialised As Boolean
    End Structure

    ''' <summary>
    ''' These table names are plain fields rather than constants, so each is Nothing until set at
    ''' run time; Initialised records whether that has happened.
    ''' </summary>
    Public Structure udtTables_local
        Public Bank_account As String
        Public Financial_plan As String
        Public Financial_plan_line As String
        Public Setaside As String
        Public Payment_type As String
        Public Initialised As Boolean
    End Structure

    Public Structure udtUser_uncommon

        'FP
        Public New_fp_copy_from_previous As enumBoolean_extended

        Public Personal As enumBoolean_extended
    End Structure
#End Region

#Region "User settings"
    ''' <summary>
    ''' Every variable here is a structure, which is a value type, so assigning one to a local makes
    ''' a copy, and changes to that copy do not reach the global.
    ''' </summary>
    Public gStandard_texts As udtgStandard_texts
    Public gDef_Bank_account As udtMemory_fields
    Public gDef_Financial_plan As udtMemory_fields          'Will be arranged by dtg_load_refresh
    Public gDef_Financial_plan_line As udtMemory_fields     'Will be arranged by dtg_load_refresh
    Public gDef_Setaside As udtMemory_fields                'Will be arranged by dtg_load_refresh
    ''' <summary>
    ''' gTables holds this module's own table names, while the first module reads its table names
    ''' from uTables.
    ''' </summary>
    Public gTables As udtTables_local
    Public gCon_help As udtCon_help_uncommon
    Public gUser As udtUser_uncommon
    Public gBas As udtBAS
    Public gFp As udtFinancial_plan
    Public gSas As udtSetasides
#End Region
End Module
