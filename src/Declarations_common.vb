''' <summary>
''' Holds the program's shared state as Public fields of value-type structures, along with fixed
''' text constants, enumerations and two platform helpers. Each Public field at module level is a
''' single instance that any code in the project can reach, so uApp, uMemory, uError and the rest
''' act as global state, and nothing here sets an order for filling them. Every structure starts
''' zeroed, which is why most enums reserve 0 for a Null member and many structures carry an
''' Initialised flag. Because these are structures, reading one into a local variable makes a copy,
''' and changes to that copy never reach the global. Reference members such as OleDb connections or
''' mail objects are shared between copies.
''' </summary>
Public Module Declarations_common
    ''' <summary>
    ''' A Date constant rather than a number, so this module's version compares chronologically
    ''' against other Date values with the ordinary comparison operators.
    ''' </summary>
    Public Const cDeclarations_common_version As Date = #2/21/2022#

    ''' <summary>
    ''' Each global below is a structure, so declaring it creates a zeroed instance: strings and
    ''' object references are Nothing, Booleans are False, and numbers and enums are 0. No
    ''' constructor runs, so any setup depends on code assigning the fields.
    ''' </summary>
    Public uOBTELIO As udtVelneVel
    Public uMachine As udtMachine
    Public uApp As udtApplication
    Public uTables As udtTables
    Public uError As udtError
    Public uDialogue As udtDialogue
    Public uOp As udtOperation
    ''' <summary>
    ''' Four independent instances of the same field-list structure. Each holds its own arrays, so
    ''' sizing uDef_Log does nothing to uDef_Preference.
    ''' </summary>
    Public uDef_Log As udtMemory_fields
    Public uDef_Preference As udtMemory_fields
    Public uDef_International As udtMemory_fields
    Public uDef_Preference_common As udtMemory_fields
    ''' <summary>
    ''' Two separate database holders of the same shape. Each keeps its own connection, command,
    ''' adapter and dataset references, so work on one does not touch the other's connection.
    ''' </summary>
    Public uMemory As udtDatabase_oledb
    Public uMemory_ProgFiles As udtDatabase_oledb
    Public uUser As udtUser_Parameters
    Public uCon_help As udtCon_help
    Public uCrypt As udtEncryption
    Public uActive As udtActive
    Public uInternet As udtInternet
    Public uEmail_connection As udtEmail_connection
    Public uReg As udtRegistration

    ''' <summary>
    ''' Holds only constants, read through the type name, for example udtStandard_texts.Upgrading,
    ''' with no instance needed. The Sql_ group holds statement keywords, while the Sql_build_,
    ''' Sql_write and Dataset_ groups hold descriptive labels.
    ''' </summary>
    Public Structure udtStandard_texts
        Public Const Alphabetical = "Alphabetical"
        Public Const Chronological = "Chronological"
        Public Const Diagnostic = "Diagnostic"
        Public Const Main_start = "Main start"
        Public Const Password_upgrade = "Password upgrade"
        ''' <summary>
        ''' Starts with a space so it can follow a name directly: "Main" &amp; Session_begin yields
        ''' "Main session begin".
        ''' </summary>
        Public Const Session_begin = " session begin"
        Public Const Upgrading = "Upgrading..."
        Public Const Sql_alter = "ALTER TABLE"
        Public Const Sql_create = "CREATE"
        Public Const Sql_delete = "DELETE"
        Public Const Sql_insert = "INSERT INTO"
        Public Const Sql_modify = "MODIFY COLUMN"
        Public Const Sql_select = "SELECT"
        Public Const Sql_show = "SHOW"
        Public Const Sql_update = "UPDATE"
        Public Const Sql_build_alter = "Sql build alter"
        Public Const Sql_build_delete = "Sql build delete"
        Public Const Sql_build_insert = "Sql build insert"
        Public Const Sql_build_select = "Sql build select"
        Public Const Sql_build_update = "Sql build update"
        Public Const Sql_build_upsert = "Sql build upsert"
        Public Const Sql_write = "Sql write"
        Public Const Dataset_clear = "Dataset clear"
        Public Const Dataset_fill = "Dataset fill"
        Public Const Dataset_read = "Dataset read"
        ''' <summary>
        ''' Date is a value type with no null of its own, so these constants give fixed values to
        ''' compare against. Time_null is a time-only literal, so its date part is the Date type's
        ''' minimum; that makes it equal to the default value of any Date field that has never been
        ''' assigned.
        ''' </summary>
        Public Const Date_null As Date = #1/1/1904#
        Public Const Time_null As Date = #12:00:00 AM#
    End Structure

    ''' <summary>
    ''' Mixes instance fields, filled in at run time, with constants that belong to the type. The
    ''' four .mdb constants contain no folder, so they name a file only relative to whatever path
    ''' they are combined with.
    ''' </summary>
    Public Structure udtVelneVel
        ''' <summary>
        ''' One declaration gives all three fields the String type; the same holds for every
        ''' comma-separated field list in this module.
        ''' </summary>
        Public Config_loc, Development_path, OBTELIO_memory_populated_no_password_loc As String
        Public Const Name_short As String = "GalnoTor Systems"
        Public Const Name_long As String = "GalnoTor Systems Limited"
        Public Const Domain As String = "velnevel.example"
        Public Const OBTELIO_memory As String = "OBTELIO_memory.mdb"
        Public Const OBTELIO_memory_populated_password As String = "OBTELIO_memory_populated_password.mdb"
        Public Const OBTELIO_memory_populated_no_password As String = "OBTELIO_memory_populated_no_password.mdb"
        Public Const OBTELIO_memory_common As String = "OBTELIO_memory_common.mdb"
        Public LLC, Prog_file_path, Profile_path, ProgrammeData, Resources_path, Support_email As String
        ''' <summary>
        ''' False in a zeroed instance; the same Boolean-flag pattern recurs across the module's
        ''' structures.
        ''' </summary>
        Public Initialised As Boolean
    End Structure

    Public Structure udtMachine
        ''' <summary>
        ''' Designation constants that belong to the type. Development_machine and Testing_machine
        ''' are separate Booleans, so nothing here stops both from being True at once.
        ''' </summary>
        Public Const Dev = "Dev", Testing = "Testing" 'pre-defined machine designations
        Public Name, Motherboard_id, Environment_dump_loc, Date_format As String
        Public Environment_known, Development_machine, Testing_machine, Initialised As Boolean
    End Structure

    Public Structure udtApplication
        Public Const App_Template As String = "Template"
        Public Const App_Contacts_merge As String = "Contacts Merge"
        Public Const App_Financier_Personal_Edition As String = "Financier Personal Edition"
        Public Const App_Financier_Commercial_Edition As String = "Financier Commercial Edition"
        Public Const App_GalnoTor_Systems_Server As String = "GalnoTor Systems Server"
        Public Const App_Seer As String = "Seer"

        ''' <summary>
        ''' These are custom .NET format strings. MM is the month (mm would be minutes) and dd is
        ''' the day, so the short form gives a four-digit year, month and day joined by dots. In the
        ''' long form, MMMM and dddd give the full month and weekday names in the current culture.
        ''' </summary>
        Public Const Default_date_format = "yyyy.MM.dd"
        Public Const Default_date_long_format = "yyyy MMMM dd, dddd"

        Public App_name, Internal_name, Name_short, Name_for_log, Name_for_preferences, English_name, Appdata_path As String

        ''' <summary>
        ''' The build number is a Double, so it can hold a fractional value and compares
        ''' numerically. The revision and completion dates are Date fields whose unset value is the
        ''' Date type's minimum.
        ''' </summary>
        Public App_build_number As Double
        Public App_revision_date, Environment_dump_completed_date, First_run_completed_date, Memory_check_completed_date As Date
        ''' <summary>
        ''' Progress bar counters. Nothing in this structure ties Progressbar_step to
        ''' Progressbar_steps_total or keeps it within range.
        ''' </summary>
        Public Progressbar_steps_difference, Progressbar_steps_total, Progressbar_step As Integer
        ''' <summary>
        ''' Run_count is a nested structure stored inline. Because uApp is a field,
        ''' uApp.Run_count.Count can be assigned in place, but copying uApp.Run_count into a local
        ''' and changing the local leaves the global unchanged.
        ''' </summary>
        Public Run_count As udtRun_count_wizard
        Public Debug, End_game, First_log_completed, First_run_in_progress, Upgraded As Boolean
        Public Appdata_emailed, Initialising As Boolean
        Public Error_log_loc, Me_, Log_loc, Prog_file_path, Sql_last_loc As String
        Public Default_left, Default_top, Startup_sequence As Short
        Public Terminating As Integer
        ''' <summary>
        ''' Colours is held by value inside uApp. Its Color fields start as Color.Empty, the default
        ''' of the Color structure, until assigned.
        ''' </summary>
        Public Colours As udtColours
        ''' <summary>
        ''' Resources() is declared without bounds, so it is Nothing until ReDim or an assignment
        ''' gives it an array. Reading its Length before then raises NullReferenceException.
        ''' </summary>
        Public Default_tab, Sql_date_format_for_insert, Sql_date_format_for_select, Resources() As String
        Public Shutdown, Progressbar_show As Boolean
        Public Voice_set As Boolean
        Public Speech_level As Short
        ''' <summary>
        ''' One initialised flag per tab plus an overall Initialised. Each flag is independent, so
        ''' setting the overall flag does not set the tab flags.
        ''' </summary>
        Public tabHome_initialised, tabAbout_initialised, tabDiagnostic_initialised, tabPassword_initialised,
               tabMemory_query_initialised, tabSettings_initialised, tabSystem_information_initialised, Initialised As Boolean

    End Structure

    ''' <summary>
    ''' Text labels, one per routine or event handler, reached through the type name like the other
    ''' constant-only structures. Some texts copy control event names exactly, such as Form_load
    ''' holding "frmMain_Load".
    ''' </summary>
    Public Structure udtApplication_subroutine_names
        Public Const uApp_initialise = "uApp initialise"
        Public Const udtDate_convert_date_to_string = "Convert date to string"
        Public Const Environment_determine = "Detect environment"
        Public Const Operating_system_determine = "Detect operating system"
        Public Const Culture_detect = "Culture detect"
        Public Const Country_detect = "Country detect"
        Public Const First_run = "First run"
        Public Const First_run_make_folders = "First run make folders"
        Public Const First_run_check_resources = "First run check resources"
        Public Const Installed_check = "Installed check"
        Public Const Appdata_email = "Email the appdata zip file"
        Public Const Check_run_count = "Check run count"
        Public Const Check_run_count_after_dialogue_tab = "Check run count after dialogue tab"
        Public Const Speak_it = "Speak it"
        Public Const Speak_greeting = "Speak greeting"
        Public Const English_convert_fn = "Convert to English"
        Public Const Sentence_case_fn = "Sentence case fn"
        Public Const Title_case_fn = "Convert to Title Case"
        Public Const Clipboard_copy_to = "Clipboard copy to"
        Public Const Sound_alert = "Sound alert"
        Public Const Ready = "Ready"
        Public Const Get_taskbar_location = "Get taskbar location"
        Public Const Msgbox_OBTELIO_top = "Msgbox OBTELIO top"
        Public Const Msgbox_OBTELIO = "Msgbox OBTELIO"
        Public Const Inputbox_OBTELIO_top = "Inputbox OBTELIO top"
        Public Const Inputbox_OBTELIO = "Inputbox OBTELIO"
        Public Const Input_chooser_top_OBTELIO = "Input chooser top OBTELIO"
        Public Const Dialogue_clear = "Dialogue clear"
        Public Const Xml_read_fn = "XML read"
        Public Const Environment_dump = "Environment dump"
        Public Const Environment_dump_email = "Environment dump email"
        Public Const Log_write = "Log write"
        Public Const Sql_write = "Sql write"
        Public Const Config_xml_create = "Config.xml create"
        Public Const File_properties_determine_fn = "File properties determine"
        Public Const Me_update = "Me update"
        Public Const Motherboard_id_fn = "Motherboard id"
        Public Const Registry_get_value_fn = "Registry get value"
        Public Const Registration = "Registration"
        Public Const Registration_request = "Registration request"
        Public Const Registration_request_email = "Registration request email"
        Public Const Registration_request_detail = "Registration request detail"
        Public Const Registration_code_submission_fn = "Registration code submission"
        Public Const Registration_code_fn = "Registration code"
        Public Const Registration_validate_email_fn = "Registration validate email"
        Public Const Register = "Register"
        Public Const Error_clear = "Error clear"
        Public Const Error_display = "Error display"
        Public Const Error_write_micron = "Error write micron"
        Public Const Error_write_mega = "Error write mega"
        Public Const Infinite_loop = "Infinite loop"
        Public Const Version_check = "Version check"
        Public Const Version_check_after_dialogue_tab = "Version check after dialogue tab"
        Public Const Version_check_sub_01 = "Version check sub 01"
        Public Const Version_check_sub_02 = "Version check sub 02"
        Public Const Extract_transform_load_Kernel_vb = "Extract transform load Kernel_vb"
        Public Const Module_list_load = "Module list load"
        Public Const App_revision_upgrade = "App_revision upgrade"
        Public Const End_game = "End game"
        Public Const Memory_create = "Memory create"
        Public Const uMemory_copy_from_progfiles = "uMemory copy from progfiles"
        Public Const Database_password_upgrade = "Database password update"
        Public Const Database_table_create = "Database table create"
        Public Const Database_instantiate = "Database instantiate"
        Public Const Memory_instantiate = "Memory instantiate"
        Public Const tDb_point_to_uMemory = "tDb point to uMemory"
        ''' <summary>
        ''' Memory_Define_log and Memory_define_International hold identical text, so comparing by
        ''' value cannot tell them apart. Sql_write likewise has the same text as
        ''' udtStandard_texts.Sql_write.
        ''' </summary>
        Public Const Memory_Define_log = "(Specific to that sub-routine.)"
        Public Const Memory_define_International = "(Specific to that sub-routine.)"
        Public Const Database_diagnostic_00 = "Database diagnostic 00"
        Public Const Database_diagnostic_level_05 = "Database diagnostic level 05"
        Public Const Database_diagnostic_level_05_part_01 = "Database diagnostic level 05, part 01"
        Public Const Database_diagnostic_level_05_part_02 = "Database diagnostic level 05, part 02"
        Public Const Database_diagnostic_level_05_part_03 = "Database diagnostic level 05, part 03"
        Public Const Database_diagnostic_level_05_part_04 = "Database diagnostic level 05, part 04"
        Public Const Database_upgrade_insert = "Database upgrade insert"
        Public Const Database_upgrade_insert_one = "Database upgrade insert one"
        Public Const Diagnostic_all_tables = "Diagnostic all tables"
        Public Const Sql_builder_alter_one = "Sql builder alter one"
        Public Const Sql_builder_delete_one = "Sql builder delete one"
        Public Const Sql_builder_update = "Sql builder update"
        Public Const Sql_builder_insert = "Sql builder insert"
        Public Const Sql_builder_select_one = "Sql builder select one"
        Public Const Sql_builder_select_many = "Sql builder select many"
        Public Const Sql_builder_upsert_one = "Sql builder upsert one"
        Public Const Sql_builder_upsert_many = "Sql builder upsert many"
        Public Const Data_fix_currency_sign_to_currency_symbol = "Data fix currency_sign to currency_symbol"
        Public Const Data_fix_currency_to_currency_ = "Data fix Currency to Currency_"
        Public Const Data_fix_field_rename = "Data fix field rename"
        Public Const Preferences_insert_first = "Preferences insert first"
        Public Const Preferences_load = "Preferences load"
        Public Const Preferences_write = "Preferences write"
        Public Const Preferences_write_one = "Preferences write one"
        Public Const Preferences_duplicate_fix = "Preferences duplicate fix"
        Public Const Log_write_memory = "Log write memory"
        Public Const Database_general = "Database general"
        Public Const Database_general_detect_table = "Database general detect table"
        Public Const Sql_conditioning = "Sql conditioning"
        Public Const Database_error_handler = "Database error handler"
        Public Const Database_query_one_fn = "Database query one"
        Public Const Memory_query_one_fn = "Memory query one"
        Public Const Last_use_fn = "Last use"
        Public Const Country_detect_from_uMemory_ProgFiles = "Country detect from uMemory_ProgFiles"
        Public Const Database_clear_partial = "Database clear partial"
        Public Const Ftp_download_prep = "Ftp download preparation"
        Public Const Ftp_download = "Ftp download"
        Public Const Internet_connection_check = "Internet connection check"
        Public Const Get_default_browser_fn = "Get default browser"
        Public Const Url_validate_fn = "Url validate"
        Public Const Email_validate_fn = "Email validate"
        Public Const Me_web_update = "Me web update"
        Public Const Country_settings_scrape = "Country settings scrape"
        Public Const Kernel_local_pre = "Kernel local pre"
        Public Const App_revision_upgrade_local = "App_revision upgrade local"
        Public Const Check_run_count_local = "Check run count local"
        Public Const Insert_sample_data = "Insert sample data"
        Public Const Encrypt_or_decrypt_fn = "Encrypt or decrypt"
        Public Const Encrypt_array_fn = "Encrypt array"
        Public Const Encrypt_byte_fn = "Encrypt byte"
        Public Const String_to_byte_array_fn = "String to byte array"
        Public Const Unicode_bytes_to_string_fn = "Unicode bytes to string"
        Public Const Encrypt_OBTELIO_fn = "Encrypt OBTELIO"
        Public Const Encrypt_OBTELIO_two_fn = "Encrypt OBTELIO two"
        Public Const Encrypt_it_fn = "Encrypt it"
        Public Const Crypt_rc4_fn = "Crypt rc4"
        Public Const RC4_processor_fn = "RC4 processor"
        Public Const Email_smtp_test = "Email smtp test"
        Public Const Email_smtp_send_fn = "Email smtp send"
        Public Const Memory_create_local = "Memory create local"
        Public Const Database_instantiate_local = "Database instantiate local"
        Public Const Database_diagnostic_local = "Database diagnostic local"
        Public Const Preferences_load_local = "Preferences load local"
        Public Const Preferences_write_local = "Preferences write local"
        Public Const Credit_card_number_check = "Credit card number check"
        Public Const Luhn_check = "Luhn check"
        Public Const Nested_if_01 = "Nested if 01"
        Public Const Nested_if_02 = "Nested if 02"
        Public Const Geo_location_get_location_info_fn = "Geo location get location info"
        Public Const Geo_location_detect = "Geo location detect"
        Public Const Geo_location_get_location_property = "Get location property"
        Public Const Read_id3_v2_tag = "Read id3 v2 tag"
        Public Const Read_id3_v2_tag_v2 = "Read id3 v2 tag v2"
        Public Const Form_load = "frmMain_Load"
        Public Const Form_load_part_2 = "Form load, part 2"
        Public Const frmMain_FormClosed = "frmMain_FormClosed"
        Public Const frmMain_FormClosing = "frmMain_FormClosing"
        Public Const Form_refresh = "Form refresh"
        Public Const btnContext_more_Click = "btnContext_more_Click"
        Public Const Enter_registration_code = "Enter registration code"
        Public Const Key_handle = "Key handle"
        Public Const tabControl_top_tabs_show = "TabControl_top tabs show"
        Public Const tabControl_top_tabs_hide = "TabControl_top tabs hide"
        Public Const tabControl_top_SelectedIndexChanged = "TabControl_top_SelectedIndexChanged"
        Public Const Top_dialogue_preparation = "Top dialogue preparation"
        Public Const top_dialogue_okay_button_Click_handler = "Top dialogue_okay_button_Click_handler"
        Public Const top_dialogue_cancel_button_Click = "Top dialogue_cancel_button_Click"
        Public Const tabFirst_run_wizard_preparation = "tabFirst_run_wizard preparation"
        Public Const First_run_wizard_set = "First run wizard set"
        Public Const btnFirst_run_next_Click = "btnFirst_run_next_Click"
        Public Const tabControl_main_tabs_show = "tabControl_main tabs show"
        Public Const tabControl_main_tabs_hide = "tabControl_main tabs hide"
        Public Const tabControl_main_SelectedIndexChanged = "tabControl_main_SelectedIndexChanged"
        Public Const Variable_update = "Variable update"
        Public Const Form_fill = "Form fill"
        Public Const btnDiagnostic_environment_dump_Click = "btnDiagnostic_environment_dump_Click"
        Public Const btnDiagnostic_first_run_Click = "btnDiagnostic_first_run_Click"
        Public Const btnDiagnostic_check_memory_structure_Click = "btnDiagnostic_check_memory_structure_Click"
        Public Const btnDiagnostic_check_all_Click = "btnDiagnostic_check_all_Click"
        Public Const tabMemory_query_preparation = "tabMemory_query preparation"
        Public Const btnSettings_okay_click = "btnSettings_okay_click"
        Public Const tabClient_registration_preparation = "tabClient registration preparation"
        Public Const txtReg_rcv_code_LostFocus = "txtReg_rcv_code_LostFocus"
    End Structure

    ''' <summary>
    ''' Registration and trial state. Trial_30_day_from_date sits at the Date type's minimum until
    ''' assigned, and the Booleans record each notification and submission step separately.
    ''' </summary>
    Public Structure udtRegistration
        Public Email_address As String
        Public Trial_30_day, Trial_30_day_20_days_notified As Boolean
        Public Trial_30_day_from_date As Date
        Public Code As String
        Public Code_sent, Message_reported, Registered As Boolean
    End Structure

    ''' <summary>
    ''' Count is a Short, while Iteration() and Iteration_message() are separate, unsized arrays.
    ''' Nothing here keeps their lengths equal to each other or to Count.
    ''' </summary>
    Public Structure udtRun_count_wizard
        Public Count As Short
        Public Iteration() As Short
        Public Iteration_message() As String
    End Structure

    Public Structure udtColours
        Public Highlight As Drawing.Color
        Public On_ As Drawing.Color
        Public Off_ As Drawing.Color
        Public Okay As Drawing.Color
        Public Cancel As Drawing.Color
        Public Alert As Drawing.Color
        Public Initialised As Boolean
    End Structure

    ''' <summary>
    ''' Values are fixed explicitly from 0 to 15, so each member's number stays the same even if
    ''' members are reordered. Null = 0 is what an unset enumActions field reads as.
    ''' </summary>
    Public Enum enumActions As Integer
        Null = 0
        Add = 1
        Add_password = 2
        Alter = 3
        Continue_ = 4
        Create = 5
        Loading = 6
        Retry = 7
        Skip = 8
        Unrecoverable_error = 9
        Update = 10
        Upgrade = 11
        Exit_ = 12
        Resume_ = 13
        Resume_Exit_path = 14
        Resume_To_main = 15
    End Enum

    ''' <summary>
    ''' A zeroed field of this type reads as Null rather than as one of the three alert kinds.
    ''' </summary>
    Public Enum enumAlert_types As Integer
        Null = 0
        Critical = 1
        Exclamation = 2
        Information = 3
    End Enum

    ''' <summary>
    ''' With Null_ at 0, a fresh field holds neither False_ nor True_, so a value that was never set
    ''' can be told apart from an explicit False_. A plain Boolean would start as False and lose
    ''' that distinction.
    ''' </summary>
    Public Enum enumBoolean_extended As Integer
        Null_ = 0 'safer than False_
        False_ = 1
        True_ = 2
    End Enum

    ''' <summary>
    ''' Eleven values from 0 to 10. Only Null equals the zeroed default, so a dialogue whose
    ''' Position was never set reads Null rather than any placement.
    ''' </summary>
    Public Enum enumDialogue_position As Integer
        Null = 0
        Full = 1
        Top_left = 2
        Top_right = 3
        Bottom_left = 4
        Bottom_right = 5
        Centre = 6
        Below = 7
        Beside = 8
        Bottom = 9
        Over = 10
    End Enum

    ''' <summary>
    ''' Several names are aliases sharing a value: Choice and Combobox_list equal Chooser (1), Ok
    ''' equals Okay_only (2), Ok_cancel equals Okay_cancel (3), and Input and Text_entry equal
    ''' Question (5). A Select Case on Input therefore also matches a value set as Question.
    ''' ToString on 5 may return any of its three names, because .NET does not guarantee which one.
    ''' </summary>
    Public Enum enumDialogue_types As Integer
        Null = 0
        Chooser = 1
        Okay_only = 2
        Okay_cancel = 3
        Yes_no = 4
        Question = 5
        Choice = Chooser
        Combobox_list = Chooser
        Ok = Okay_only
        Ok_cancel = Okay_cancel
        Input = Question
        Text_entry = Question
        ''' <summary>
        ''' Explicit 6 and 7 follow Question's 5. Had they been implicit, numbering would continue
        ''' from Text_entry, whose value is also 5, giving the same 6.
        ''' </summary>
        Yes_no_cancel = 6
        input_protected = 7
    End Enum

    ''' <summary>
    ''' Stored as Short. Off is 1 and On_ is 2, so a setting never loaded reads Null.
    ''' CBool(enumStandard_off_on.Off) is True because the value is non-zero.
    ''' </summary>
    Public Enum enumStandard_off_on As Short
        Null = 0
        Off = 1
        On_ = 2
    End Enum

    ''' <summary>
    ''' Null_ at 0 keeps a status that was never assigned distinct from every named state, for the
    ''' same reason as enumBoolean_extended.
    ''' </summary>
    Public Enum enumStatus As Integer
        Null_ = 0 'safer than False_
        Initiation = 1
        Cancelled = 2
        Failed = 3
        Completion = 4
        Termination = 5
    End Enum

    ''' Represents the location of the task bar on the screen.
    Public Enum enumTaskbar_Location As Integer
        ''' The taskbar is on the top side of the screen.
        Top = 0
        ''' The taskbar is on the bottom side of the screen.
        Bottom = 1
        ''' The taskbar is on the left side of the screen.
        Left = 2
        ''' The taskbar is on the right side of the screen.
        Right = 3
    End Enum

    ''' <summary>
    ''' A theme field that was never set reads Null (0), not Light, Dark or System.
    ''' </summary>
    Public Enum enumTheme As Integer
        Null = 0
        Light = 1
        Dark = 2
        System = 3
    End Enum

    ''' <summary>
    ''' Country, currency and organisation strings, all Nothing until assigned. Initialised is a
    ''' separate flag that starts False.
    ''' </summary>
    Public Structure udtActive
        Public Country, Currency_tla, Currency_symbol, Currency_format, Corporation_name, Branch_name As String
        Public Initialised As Boolean
    End Structure

    ''' <summary>
    ''' Holds one OleDb database's location, connection string, command text, connection objects and
    ''' upgrade counters. Conn, Cmd, Data_adapter and Dataset are references, so copying the
    ''' structure shares those objects between copies while the counters are copied independently.
    ''' </summary>
    Public Structure udtDatabase_oledb
        Public Initialised, Changed, Speech_marks_required As Boolean
        Public Database_loc, Conn_str, Cmd_str, Error_, Error_table, Indent, Table_name, Upgrade_table_name As String
        Public Database_version As Short
        Public Upgrade_counter As Integer
        Public Conn As OleDb.OleDbConnection
        Public Cmd As OleDb.OleDbCommand
        Public Data_adapter As OleDb.OleDbDataAdapter
        Public Dataset As DataSet
        Public Attempt, Rows_affected As Integer
        ''' <summary>
        ''' Three-state, so a freshly declared holder reads Null_ rather than False_ until assigned.
        ''' </summary>
        Public Use_password As enumBoolean_extended
        Public Upgrade_in_progress As Boolean
    End Structure

    ''' <summary>
    ''' Describes one table's fields as separate arrays: names, types, values, and condition
    ''' operator and value pairs. All five arrays start as Nothing and are sized independently.
    ''' Length is a separate Short, capped at 32767, and is not updated when an array is resized.
    ''' </summary>
    Public Structure udtMemory_fields
        Public Table_name As String
        Public Length As Short
        Public Field_name(), Field_type() As String
        ''' <summary>
        ''' Object arrays accept any value by boxing, so an Integer stored here is read back as
        ''' Object and needs a conversion before numeric use.
        ''' </summary>
        Public Field_value() As Object
        Public Condition_operator() As String
        Public Condition_value() As Object
        Public Test_field As String
    End Structure

    ''' <summary>
    ''' Log is an instance field set at run time, while Preference and Information_Schema.Columns
    ''' are compile-time constants. The latter contains a dot, so it names the schema-qualified
    ''' columns view rather than a simple table.
    ''' </summary>
    Public Structure udtTables
        Public Initialised As Boolean
        Public Log As String
        Public Const Preference As String = "Preference"
        Public Const Information_Schema_Columns As String = "Information_Schema.Columns"
    End Structure

    ''' <summary>
    ''' Pairs a Date with a string; nothing here keeps String_ in step with Date_.
    ''' </summary>
    Public Structure udtDate
        Public Date_ As Date
        Public String_ As String
    End Structure

    ''' <summary>
    ''' Three separate diagnostic progress flags, all False in a zeroed instance.
    ''' </summary>
    Public Structure udtDiagnostic
        Public In_progress, All_tables_in_progress, All_tables_done As Boolean
    End Structure

    ''' <summary>
    ''' Carries one dialogue's inputs and outputs: type, alert kind, position and prompt, plus the
    ''' returned DialogResult, number and text. Parent is typed Object, so it can hold any form or
    ''' control but exposes no members without a cast. Dialogue_result starts at 0, which is
    ''' DialogResult.None.
    ''' </summary>
    Public Structure udtDialogue
        Public Dialogue_type As enumDialogue_types
        Public Alert As enumAlert_types
        Public Combobox_last As Declarations.enumDialogue_combobox_items
        Public Parent As Object
        Public Dialogue_result As DialogResult
        Public Prompt As String
        Public Position As enumDialogue_position
        Public Response_num As Integer
        Public Response_str As String
        Public Active As Boolean
        Public Called_from As String

        'tooltips
        Public Const txtPrompt_MouseHover = "This is asking you a question."
        ''' <summary>
        ''' Hover texts held as constants of the type, so every dialogue instance shares them and
        ''' they cannot be changed at run time.
        ''' </summary>
        Public Const txtResponse_MouseHover = "This is a suggested response."
        Public Const cboResponse_MouseHover = "Select from one of the available options."
        Public Const Okay_button_MouseHover = "Click the Okay button when you are happy with your response."
        Public Const Cancel_button_MouseHover = "Click the Cancel button to cancel this choice."


    End Structure

    ''' <summary>
    ''' SMTP settings and a single SmtpClient reference. The password sits in an ordinary String
    ''' field next to the address and server, and Smtp_working and Initialised start False.
    ''' </summary>
    Public Structure udtEmail_connection

        Public From_address, From_password, Smtp_server As String
        Public Smtp_client As Net.Mail.SmtpClient
        Public Smtp_working, Initialised As Boolean

    End Structure

    ''' <summary>
    ''' Attachment and MailMessage are disposable reference types. Copying this structure copies
    ''' only the references, so every copy points to the same message and attachment objects.
    ''' </summary>
    Public Structure udtEmail_message
        Public Recipient_address, Subject, Body As String 'email parameters
        Public Attachment_loc As String
        Public Attachment As Net.Mail.Attachment
        Public Mail_message As Net.Mail.MailMessage
        Public Sent, Initialised As Boolean
    End Structure

    Public Structure udtEncryption

        ''' <summary>
        ''' Text fields for plaintext, cyphertext, key and credentials, all Nothing until assigned.
        ''' </summary>
        Public Plaintext, Cyphertext, Private_key, Temp, User_name, Password As String
        Public i, j As Short
        Public Test As Boolean
        Public Initialised As Boolean

    End Structure

    '***** begin - master error handling variables *****
    Public Structure udtError
        ''' <summary>
        ''' Number is a Decimal, the same type as udtLocals.Error_number, so values pass between the
        ''' two without conversion.
        ''' </summary>
        Public Number As Decimal
        Public Source, Description, Extra As String
        Public Count As Integer
        ''' <summary>
        ''' A constant of the type, 20, kept as a Short. Comparing it with the Integer Count widens
        ''' it first, so a Count of 20 compares equal.
        ''' </summary>
        Public Const Infinite_loop_limit As Short = 20
        Public Last_error_sub, Message As String
        Public Reported, Speech_error_reported As Boolean
    End Structure
    '***** end - master error handling variables *****

    Public Structure udtFile
        ''' <summary>
        ''' Describes one file's attributes and copy paths. File_length is a Long because byte sizes
        ''' can exceed the Integer maximum of 2,147,483,647. Free_file is an Integer, the type VB's
        ''' FreeFile returns.
        ''' </summary>
        Public File_attributes As String
        Public File_creation_time As Date
        Public File_exists As Boolean
        Public File_extension, File_full_name As String
        Public File_is_read_only As Boolean
        Public File_last_access_time, File_last_write_time As Date
        Public File_length As Long
        Public File_name, File_path, File_name_short, Path_delimiter As String
        Public Free_file As Integer
        Public Copy_source, Copy_source_path, Copy_destination, Copy_destination_path, Open_file As String
        Public Text_read_line As String
    End Structure

    ''' <summary>
    ''' IPHostEntry and IPAddress are reference types, so both are Nothing until assigned;
    ''' Internet_connection starts False.
    ''' </summary>
    Public Structure udtInternet
        Public Internet_connection As Boolean
        Public Remote_host As Net.IPHostEntry
        Public Server_address As Net.IPAddress
    End Structure

    ''' <summary>
    ''' Working state for one routine: its name, action, status, step counts and error details.
    ''' Continue_ and Success use the three-state enum, so an untouched instance reads Null_ for
    ''' both rather than a failure.
    ''' </summary>
    Public Structure udtLocals
        Public Subr As String
        Public Changed As Boolean
        Public Action As enumActions
        Public Status As enumStatus
        Public Response, Msg, Step_ As String
        Public Steps_completed, Steps_to_complete, Error_count As Integer
        Public Error_number As Decimal
        Public Error_description As String
        Public Continue_, Success As enumBoolean_extended
    End Structure

    ''' <summary>
    ''' Help text strings: a general default, a Brought field and one default per tab, all Nothing
    ''' until assigned.
    ''' </summary>
    Public Structure udtCon_help
        Public Default_, Brought, F1_default, Home_default, FRW_default, About_default,
            Diagnostic_default, Memory_query_default, Password_default, Settings_default, System_information_default As String
        Public Initialised As Boolean
    End Structure

    ''' <summary>
    ''' Diagnostics is held inline. Writing uOp.Diagnostics.In_progress = True updates the global,
    ''' whereas changing a local copy of uOp.Diagnostics does not.
    ''' </summary>
    Public Structure udtOperation
        Public Subr, Result, Called_from, Event_ As String 'sub-routine name, transaction result, function/sub called from
        Public Success, Administer As Boolean
        Public Diagnostics As udtDiagnostic
        Public Form_initialising, Form_updating, Form_refreshing, Form_loaded As Boolean
    End Structure

    Public Structure udtSearch
        Public Keyword, Sub_keyword As String
    End Structure

    Public Structure udtUser_Parameters
        Public Appdata_path, First_name, My_dox, Profile_path, Resources_path, Database_loc, Tab_last As String
        ''' <summary>
        ''' Window position and size are held as Integers. First_run_wizard_step is an Integer while
        ''' First_run_wizard_max is a Short, so comparing them widens the Short.
        ''' </summary>
        Public Main_top, Main_left, Main_width, Main_height As Integer
        Public First_run_wizard_step, Speech As Integer
        Public First_run_wizard_max As Short
        Public First_run_wizard, First_run_wizard_loading, First_run_wizard_completed As Boolean
        Public Min_sys_tray, Preferences_changed, Preferences_loaded, Start_maximised, Cancel, Initialised As Boolean
        Public Theme As enumTheme
        Public Start_home_tab As enumStandard_off_on
        ''' <summary>
        ''' Theme and Start_home_tab read Null when zeroed, but enumTaskbar_Location has no Null
        ''' member: 0 is Top. A zeroed instance therefore reports the taskbar at the top before
        ''' anything is assigned.
        ''' </summary>
        Public Taskbar_location As enumTaskbar_Location
    End Structure

    ''' <summary>
    ''' Declares the ANSI GetUserNameA from advapi32. The caller passes a String already filled to
    ''' the buffer size, for example Space(256) with nSize set to 256. On success the function
    ''' returns non-zero and sets nSize to the number of characters written, including the
    ''' terminating null, so the name is the first nSize - 1 characters. VB's Declare marshals the
    ''' ByVal String as an ANSI buffer whose changes come back to the caller.
    ''' </summary>
    Public Declare Function Get_this_user_fn Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    ''' <summary>
    ''' Maps only the two screen-size indexes onto Screen.PrimaryScreen.Bounds. Bounds covers the
    ''' whole primary screen, including any taskbar, unlike WorkingArea.
    ''' </summary>
    Public Function Get_system_metrics_fn(ByVal nIndex As Integer) As Integer
        ' user32's GetSystemMetrics, done with the framework: the primary screen's width or height.
        Select Case nIndex
            Case SystemMetrics.SM_CXSCREEN : Return Screen.PrimaryScreen.Bounds.Width
            Case SystemMetrics.SM_CYSCREEN : Return Screen.PrimaryScreen.Bounds.Height
        End Select
        ' Every index other than the two above lands here and returns 0, a result that cannot be
        ' told apart from a real zero measurement.
        Return 0
    End Function

End Module
