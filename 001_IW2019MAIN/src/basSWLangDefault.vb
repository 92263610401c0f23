''' <summary>
''' Builds the built-in English string table, a Hashtable that maps lookup keys to the text the user
''' sees: button captions, numbered error and warning messages, model and marker property names with
''' their help, designer instructions, menus, form labels and tooltips. A single procedure allocates
''' a fresh table, tags it with a language code and name, and then adds every entry in one straight
''' pass with no branching. Message texts carry numbered %n% tokens where run-time values such as
''' file names, field names or counts belong, and captions carry &amp; to mark keyboard access keys.
''' Error trapping is switched off for the whole pass, so a failing Add is passed over and the
''' entries after it still load.
''' </summary>
Module basSWLangDefault

    ''' <summary>
    ''' Takes the table ByRef and replaces the caller's reference with a newly allocated Hashtable,
    ''' so whatever the caller passed in, including Nothing, is discarded rather than merged;
    ''' afterwards the variable holds only the entries added here. The default Hashtable comparer is
    ''' case-sensitive, so a lookup must match a key's case exactly: "btnOk" and "btnOK" would be
    ''' different keys.
    ''' </summary>
    Friend Sub SW_LangLoadDefault(ByRef h As Hashtable)
        ' With Resume Next active, a key added twice makes Hashtable.Add raise an
        ' ArgumentException that is silently skipped, so the first value added under a key is the
        ' one kept and the rest of the list still loads. Any other failure in the routine is
        ' skipped the same way, so the routine never reports an error to its caller.
        On Error Resume Next
        ' The table must exist before the first Add; it reaches the caller only through the ByRef
        ' parameter, which is why h is passed ByRef.
        h = New Hashtable

        ' The language code and name are stored as ordinary entries next to the UI strings, so
        ' they are read with the same key lookup as any caption.
        h.Add("lang_code", "en")
        h.Add("lang_name", "English")

        '* COMMON DIALOG BOX BUTTON CAPTIONS
        h.Add("btnCancel", "Cancel")
        ' In Windows Forms captions an & marks the next character as the access key and is not
        ' drawn itself, so "&Close" shows as Close with C underlined and is reached with Alt+C.
        ' Cancel, Ok, Save, Pause and Resume have no access key.
        h.Add("btnOk", "Ok")
        h.Add("btnSave", "Save")
        h.Add("btnClose", "&Close")
        h.Add("btnHelp", "&Help")
        h.Add("btnPause", "Pause")
        h.Add("btnResume", "Resume")
        h.Add("btnNext", "&Next>")

        '* ERROR MESSAGES
        '* Errors 101 - 199, fatal errors
        h.Add("errNoSourceFile", "E101: Source file name not supplied.")
        ' Fatal codes sit in blocks: E101 for a missing source name, E121 to E131 for connection
        ' and output failures, E141 to E144 for model and key-field problems, and E199 as the
        ' catch-all. Each text starts with its own code, so the code appears wherever the message
        ' is shown or logged.
        h.Add("errDbConnect", "E121: Database connection failed.")
        h.Add("errTableConnect", "E122: Output table connection failed.")
        ' %1% marks where a run-time value goes, here a table name: with the table Orders the
        ' message reads E123: Table 'Orders' not updateable.
        h.Add("errTableNotUpdateable", "E123: Table '%1%' not updateable.")
        h.Add("errOutputCell", "E124: Cell or range '%1%' not found in output Excel file.")
        h.Add("errTableCreate", "E125: Unable to create output table '%1%', please check model or create table manually.")
        h.Add("errOutputFile", "E126: Could not open/create output file '%1%'.")
        h.Add("errExcelReadOnly", "E127: Output Excel file '%1%' is readonly, or currently opened in Excel.")
        h.Add("errExcelSave", "E128: Error while saving output Excel file '%1%'.")
        h.Add("errSqlBuild", "E129: Error building SQL statement.")
        h.Add("errConfirmDel", "E130: Delete of existing table not confirmed, import aborted. Change Table Action setting and try again.")
        h.Add("errOutputObj", "E131: Output creation failed.")
        h.Add("errNoFields", "E141: The import model has no fields.")
        h.Add("errNoOutputFields", "E142: The output table exists but does not contain any of fields defined in the model, nothing imported.")
        ' E143 and E144 both concern the Update record action: E143 covers a model with no Update
        ' Key field at all, E144 a key field that the output table lacks, and both texts offer
        ' Insert as the way out.
        h.Add("errNoUpdFields", "E143: Record Action Error: 'Update' specified but without any Update Key fields, either select Insert as import action or set the Update Key field property for at least one field.")
        h.Add("errUpdFieldMissing", "E144: Update Record Action specified but update key field '%1%' is missing in the output table. Either select Insert as import action or unset the Update Key field property for this field.")
        h.Add("errUnhandled", "E199: Unhandled import error.")

        '* Warning 201 - 299, every line in import file is a warning
        h.Add("warnSourceNotFound", "W201: Source file '%1%' not found. (path: %2%)")
        ' Warnings follow the same block scheme as the errors: W201 to W203 for opening inputs,
        ' W221 to W227 for writing output, W241 to W253 for field conversion, formula, filter and
        ' marker problems, W281 to W285 for run-level conditions and W299 as the catch-all. W201
        ' above takes two values, the file name in %1% and its path in %2%.
        h.Add("warnFileOpen", "W202: Error while opening file '%1%'.")
        h.Add("warnExcelRange", "W203: Could not open import range '%1%' in input Excel file '%2%'.")

        ' The tokens appear in the text in the order %2%, %3%, %1%, so each value is identified by
        ' its number and not by where it falls in the sentence; the %1% value ends up after the
        ' Value part.
        h.Add("warnRecordAppend", "W221: Error while appending record. Field Name='%2%' Value='%3%' %1%")
        h.Add("warnRecordInsert", "W222: Record insert failed.")
        ' This entry uses the same code W222 as warnRecordInsert and adds the reason, a worksheet
        ' with no rows left, telling the user that every later insert is dropped as well.
        h.Add("warnRecordInsertXls", "W222: Record insert failed. Reached last row of worksheet. All further inserts are dropped.")
        h.Add("warnRecordUpdate", "W223: Record update failed.")
        h.Add("warnEmptyFailed", "W224: Failed to delete existing records from output table '%1%'.")
        h.Add("warnDropFailed", "W225: Table Action Error: 'Create' specified but unable to drop (delete) the existing output table failed, using existing table.")
        h.Add("warnExcelClose", "W226: Error while closing output Excel file.")
        ' %1% comes before the SQL text in %2%, so the failing statement is shown at the end of
        ' the message, where a long statement does not hide the rest.
        h.Add("warnExecuteSql", "W227: Error executing SQL statement. %1% SQL=%2%")

        h.Add("warnFieldNotFound", "W241: Field '%1%' not found in output table, field skipped.")
        h.Add("warnFieldCreate", "W242: Unable to create field '%1%'.")
        ' W243 and W244 take three values each: the field, the setting used for conversion
        ' (fraction mark or date format) and the raw imported text. For field Price with fraction
        ' mark ',' and input 12.5 the text reads: W243: Numeric conversion error in field 'Price'
        ' with fraction mark ',', the imported data to convert was '12.5'.
        h.Add("warnNumericConv", "W243: Numeric conversion error in field '%1%' with fraction mark '%2%', the imported data to convert was '%3%'.")
        h.Add("warnDateConv", "W244: Date/time conversion error in field '%1%' with date format '%2%', the imported data to convert was '%3%'.")
        ' W245 and W246 report a compile failure after which the import goes on without that
        ' filter or formula, while W247 and W248 report a failure while evaluating, and W247
        ' states that the record is not imported.
        h.Add("warnCompileFilter", "W245: Filter compile error. Ignoring Filter, importing all records.")
        h.Add("warnCompileFormula", "W246: Formula compile error, ignoring Formula.")
        h.Add("warnFilter", "W247: Error in filter. Record not imported.")
        h.Add("warnFormula", "W248: Error in formula '%1%' of field '%2%'.")
        h.Add("warnRegex", "W249: Error in regex formula '%1%' of field '%2%'.")
        h.Add("warnUndefMarker", "W250: Undefined marker number '%1%' in field '%2%'.")
        ' W251 shows three values together, the field, the marker number and the Multi Line End
        ' setting, so the message names the full combination that was rejected.
        h.Add("warnMultilineMarker", "W251: Invalid marker number. Defined in multiline field: '%1%', Marker no: '%2%', Multi Line End: '%3%'")
        ' %2% is a line count: with 50 the message ends "truncated to 50 lines."
        h.Add("warnMulitlineTrunc", "W252: Multiline field '%1%' truncated to %2% lines.")
        h.Add("warnMarkerWoFields", "W253: No fields defined for Marker '%1%'.")

        h.Add("warnCanceled", "W281: Import canceled by user.")
        ' W282 sits in the warning range and has no tokens; its text tells the user that only part
        ' of the file(s) will be imported.
        h.Add("warnShareware", "W282: This software is unregistered, ONLY PART OF THE FILE(S) WILL BE IMPORTED. Please enter your registration code via Enter Registration Code option in the Help menu. See help on ordering a registration code to enable unlimited imports.")
        h.Add("warnCompilerInit", "W283: Formula compilation failed, formulas and filters are not available.")
        ' W284 has no tokens; its text sends the user to the log file for messages beyond those
        ' shown.
        h.Add("warnMoreMessages", "W284: More messages received: see log file for details.")
        h.Add("warnAutomation", "W285: Automation action failed: '%1%'")
        h.Add("warnOther", "W299: Other warning.")

        '* MODEL PROPERTIES
        h.Add("propFieldName", "Field Name")
        ' Model properties come in pairs, a key for the display name and the same key with a Help
        ' suffix for its description, so the help text for a property's key sits under that key
        ' plus Help, as with propFieldName and propFieldNameHelp.
        h.Add("propFieldNameHelp", "The name of the field.")
        h.Add("propConvType", "Convert To")
        h.Add("propConvTypeHelp", "Sets how the imported text is converted.")
        h.Add("propConvMethod", "Conversion Method")
        h.Add("propConvMethodHelp", "Further specifies how to convert the imported text into the 'Convert To' type.")
        h.Add("propDelimFieldNo", "Delim Field No")
        h.Add("propDelimFieldNoHelp", "The number of the delimited subfield.")
        h.Add("propDelimiter", "Delimiter")
        h.Add("propDelimiterHelp", "The delimiter for subfields.")
        h.Add("propDelimTextQual", "Text Qualifier")
        h.Add("propDelimTextQualHelp", "The character used to define text in subfields.")
        h.Add("propFormula", "Formula")
        h.Add("propFormulaHelp", "This formula is evaluated before the field is stored.")
        h.Add("propFormulaName", "FormulaName")
        ' The FormulaName help describes the value as the field name without special characters
        ' and as read only; this entry holds only that text.
        h.Add("propFormulaNameHelp", "The name of the field as used in formulas, same as the fieldname without any special characters. (Read Only)")
        h.Add("propFormulaEval", "Formula Evaluation")
        h.Add("propFormulaEvalHelp", "Deterimines when the field is evaluated and the evaluation order.")
        h.Add("propSkip", "Skip Field")
        h.Add("propSkipHelp", "Do not output this field to the destination table.")
        h.Add("propDataType", "Data Type")
        h.Add("propDataTypeHelp", "The data type to use when creating a new table.")
        h.Add("propUpdateKey", "Update Key")
        h.Add("propUpdateKeyHelp", "When 'Update' import action is selected, import data updates table records with matching key fields.")
        h.Add("propRepeatEmpty", "Repeat on Empty")
        h.Add("propRepeatEmptyHelp", "Repeat previous value if the imported data is empty.")
        h.Add("propRepeatNoImport", "Repeat on No Import")
        h.Add("propRepeatNoImportHelp", "Repeat the previous value if no new data was imported.")

        h.Add("propConnectString", "Connect String")
        h.Add("propConnectStringHelp", "Connect String for database connection.")
        h.Add("propDateFormat", "Date Format")
        h.Add("propDateFormatHelp", "Use the characters y,m,d to specify the date format and use h,m,s to specify the time format.")
        h.Add("propCellOrRange", "Output Cell/Range")
        h.Add("propCellOrRangeHelp", "The cell or range where the imported table is stored.")
        h.Add("propDefaultValue", "Default Value")
        h.Add("propDefaultValueHelp", "The field is set to this value if the field is empty.")
        h.Add("propColumnNo", "Column Number")
        h.Add("propColumnNoHelp", "The column number in the input table.")
        h.Add("propMarkerNo", "Marker Number")
        h.Add("propMarkerNoHelp", "The marker number that will trigger the import of this field.")
        h.Add("propLine", "Line")
        h.Add("propLineHelp", "The line offset relative to the line where the marker matched.")
        h.Add("propStart", "Start")
        h.Add("propStartHelp", "The first character position on the line for this field.")
        h.Add("propLength", "Length")
        h.Add("propLengthHelp", "The number of characters to import.")
        h.Add("propMultilineEnd", "Multi Line End")
        h.Add("propMultilineEndHelp", "For multiline imports, determines when the field ends.")
        h.Add("propMultilineClip", "Multi Line Clip")
        h.Add("propMultilineClipHelp", "If clip is true then all lines are clipped according to the Start and Length properties, if false then full lines are imported.")
        h.Add("propMultilineTrim", "Multi Line Trim")
        h.Add("propMultilineTrimHelp", "Removes leading and trailing spaces from each line")
        h.Add("propMultilineLineBreak", "Multi Line Line Break")
        h.Add("propMultilineLineBreakHelp", "The newline characters in the multiline field are replaced with this property.")
        h.Add("propNumberFormat", "Number Format")
        h.Add("propNumberFormatHelp", "Specifies how numbers are formatted.")
        ' propFDelimiter and propDelimiter both display as Delimiter, and propFTextQualifier and
        ' propDelimTextQual both as Text Qualifier; by their help texts the F keys describe whole
        ' fields and lines and the others describe subfields.
        h.Add("propFDelimiter", "Delimiter")
        h.Add("propFDelimiterHelp", "The delimiter for fields.")
        h.Add("propFTextQualifier", "Text Qualifier")
        h.Add("propFTextQualifierHelp", "Fields are enclosed between text qualifiers.")
        h.Add("propFLineDelimiter", "Line Delimiter")
        h.Add("propFLineDelimiterHelp", "The delimiter for lines.")
        h.Add("propPreImportSQL", "Pre Import SQL")
        ' The Pre and Post SQL help texts tie each setting to one end of the database connection:
        ' right after it opens and just before it closes.
        h.Add("propPreImportSQLHelp", "SQL statement(s) to execute before starting the import; immediately after the database connection is established.")
        h.Add("propPostImportSQL", "Post Import SQL")
        h.Add("propPostImportSQLHelp", "SQL statement(s) to execute after import has finished; just before the database connection is closed.")

        '* MARKER PROPERTIES
        h.Add("mpropMarkerNo", "Marker No")
        ' Marker property keys carry an mprop prefix, which keeps them apart from field properties
        ' with the same display name: mpropMarkerColumnNo and propColumnNo both show as Column
        ' Number.
        h.Add("mpropMarkerNoHelp", "Marker Number: Used to identify the marker.")
        h.Add("mpropMarkerType", "Marker Type")
        h.Add("mpropMarkerTypeHelp", "Type: Record markers will store a record when matched.")
        h.Add("mpropMarkerLineOffset", "Line Offset")
        h.Add("mpropMarkerLineOffsetHelp", "Line Offset: For discard markers only, line offset relative to the matched marker line.")
        h.Add("mpropMarkerColumnNo", "Column Number")
        ' The help text makes 0 the value that matches the marker pattern against the whole line
        ' instead of a single column.
        h.Add("mpropMarkerColumnNoHelp", "The marker pattern is matched against this column number. Enter 0 to match against the whole line.")

        '*treeModel nodes
        h.Add("propNodeRepeat", "Repeat")
        h.Add("propNodeField", "Field")

        '* WHOLE IMPORT DESIGNER
        h.Add("iwiWholeCaption", "Whole File Import Designer")
        ' The continued lines joined with & form one string. A doubled quote inside a literal
        ' yields a single quote character, so the -r example shows between ordinary quotes in the
        ' help text.
        h.Add("iwiWholeHelp", "INSTRUCTIONS: Enter the source file(s) below. " & _
            "You can use the ? and * wildcards, and the -r option to import all " & _
            "subdirectories recursively. For example ""-r C:\MyDir\*.*"" imports" & _
            " all files from C:\MyDir and from all subdirectories of C:\MyDir.")

        '* FIXED IMPORT DESIGNER
        h.Add("iwiFixedCaption", "Fixed Position File Import Designer")
        ' These pieces are joined with + instead of &; since every operand is a String literal, +
        ' concatenates here and yields the same single string as &.
        h.Add("iwiFixedHelp", "INSTRUCTIONS: Edit the marker Pattern to match the lines you want to import, " + _
            "verify that only the lines you want to match are highlighted in the 'Source File'. " + _
            "Then select field data in the 'Source File', and modify " + _
            "the 'Field Properties' as required. When finished press the 'Preview' button to test the import. " + _
            "See help file for details.")

        '* DELIMITED IMPORT DESIGNER
        h.Add("iwiDelimCaption", "Delimited File Import Designer")
        h.Add("iwiDelimHelp", "INSTRUCTIONS: Select delimiter, text qualifier then press the 'Build Model' button. " & _
            "Verify the result in 'Source Data'. Now change the 'Model' and 'Field Properties' as required.")

        '* EXCEL IMPORT DESIGNER
        h.Add("iwiExcelCaption", "Excel Import Designer")
        h.Add("iwiExcelHelp", "INSTRUCTIONS: Select the Excel cell or range you want to import, then press the 'Build Model' button.")

        '* HTML DESIGNER
        h.Add("iwiHtmlCaption", "HTML Table Import Designer")
        h.Add("iwiHtmlHelp", "INSTRUCTIONS: Select a table from the 'Tables in HTML file' and set the checkboxes as desired, then press " & _
           "the 'Build Model' button to create a new model. Use the 'Model' and " & _
           "'Properties' browser to modify the import definition.")
        h.Add("iwiHtmlTableNode", "Table")

        '* XML DESIGNER
        h.Add("iwiXmlCaption", "XML Import Designer")
        h.Add("iwiXmlHelp", "INSTRUCTIONS: Select the XML tag that specifies the records you want to import, then press the 'Build Model' button.")

        '* MENUS AND TOOLBAR
        h.Add("frmMain_mnuFile", "Model &File")
        ' Menu keys follow a form name, underscore, control name pattern such as
        ' frmMain_mnuFileOpen, and the & in each caption picks the access key; in E&xit it is x,
        ' not the first letter.
        h.Add("frmMain_mnuFileNew", "&New")
        h.Add("frmMain_mnuFileOpen", "&Open")
        h.Add("frmMain_mnuFileModify", "&Modify")
        h.Add("frmMain_mnuFileSave", "&Save")
        h.Add("frmMain_mnuFileSaveAs", "Save &As")
        h.Add("frmMain_mnuFileExit", "E&xit")
        h.Add("frmMain_mnuImport", "&Import")
        ' frmMain_mnuImport and frmMain_mnuImportImport have the same caption &Import but are
        ' separate keys, so each can be changed alone.
        h.Add("frmMain_mnuImportImport", "&Import")
        h.Add("frmMain_mnuImportPreview", "&Preview")
        h.Add("frmMain_mnuImportViewLog", "View &Log")
        h.Add("frmMain_mnuImportViewTbl", "View &Table")
        h.Add("frmMain_mnuOptions", "&Options")
        h.Add("frmMain_mnuOptionsPwd", "Change Password")
        h.Add("frmMain_mnuOptionsReg", "&Registration Code")
        h.Add("frmMain_mnuOptionsPref", "Preferences")
        h.Add("frmMain_mnuHelp", "&Help")
        h.Add("frmMain_mnuHelpHelp", "&Help")
        h.Add("frmMain_mnuHelpAbout", "A&bout")

        '* MAIN FORM
        h.Add("frmMain_ModelFile", "Model File")
        h.Add("frmMain_LogFile", "Log File")
        h.Add("frmMain_ModelDescr", "Model Description")
        h.Add("frmMain_SourceFile", "Source File(s)")
        h.Add("frmMain_Filter", "Filter")
        h.Add("frmMain_IgnoreWarn", "Ignore Type Conversion Warnings")
        h.Add("frmMain_SelectLogFile", "Select Log File")
        h.Add("frmMain_SelectSourceFile", "Select source file(s)")
        h.Add("frmMain_ErrTextEditor", "Could not start text editor to view file. Check editor command line setting in Options.")

        h.Add("frmMain_ErrDbOpen", "Unable to open database: %1%")
        ' %1% stands between the two sentences, so whatever value is put there separates the
        ' statement from the question.
        h.Add("frmMain_SaveChanges", "The model has changed.%1%Do you want to save the changes?")
        h.Add("frmMain_ErrSavingFile", "An error occurred while saving file '%1%': %2%")
        h.Add("frmMain_SelectModelFile", "Select Model to Open")

        h.Add("frmMain_CancelImport", "Cancel current import?")

        '* REGISTER
        h.Add("frmSplash_Label1", "Thank you for trying Import Wizard")
        h.Add("frmSplash_Label2", "This is not free software. You can evaluate the software for up to 30 days. If you would like to continue using the software you have to purchase a Registration Code.")
        h.Add("frmSplash_Register", "Click here to Register Online")
        h.Add("frmSplash_Label4", "The registered version does not display this notice.")

        '* REGISTER
        h.Add("frmRegister_Caption", "Enter Registration Code")
        h.Add("frmRegister_Label", "Registration code. (Use Copy and Paste for best results)")
        h.Add("frmRegister_RegOk", "Registration successful.")
        h.Add("frmRegister_RegFailed", "Registration failed. Please verify that code is entered correctly.")
        h.Add("frmRegister_ConfirmRem", "Click Ok to remove registration code.")
        h.Add("frmRegister_Removed", "Registration code has been removed.")

        '* ABOUT
        h.Add("frmAbout_Caption", "About %1%")
        h.Add("frmAbout_LicensedTo", "Licensed to:")

        '* NEW WIZARD
        h.Add("frmNew_Caption", "Define Import Model")
        h.Add("frmNew_Select", "Select Type of Source File")
        ' The new-model options each carry their own access key, F, D and H here and P and W in
        ' frmNew_txtPdf and frmNew_txtWhole further down; the five letters are all different.
        h.Add("frmNew_SelectFixed", "&Fixed - A record can span multiple lines and/or have information in headers")
        h.Add("frmNew_SelectDelim", "&Delimited - Each record is on a single line and fields are separated by a character such as a comma")
        h.Add("frmNew_SelectHtmlTable", "&HTML Table - Import a HTML table")

        '* IMPORT PREVIEW
        h.Add("frmImpPreview_Init", "Import Initializing")
        h.Add("frmImpPreview_Running", "Import Running")
        h.Add("frmImpPreview_Paused", "Import Paused")
        h.Add("frmImpPreview_Closed", "Import Closed")
        h.Add("frmImpPreview_Completed", "Import Completed")
        ' %1% is a row limit: with 100 the text reads Import Cancelled: Preview displays up to 100
        ' rows.
        h.Add("frmImpPreview_Cancelled", "Import Cancelled: Preview displays up to %1% rows.")
        h.Add("frmImpPreview_Failed", "Import Failed")

        '* PREVIEW
        h.Add("frmPreview_Caption", "Preview")
        h.Add("frmPreview_SkippedField", "Skipped")
        h.Add("frmPreview_ShowSkipped", "Show skipped fields")

        '* ODBC
        h.Add("frmOdbc_Caption", "ODBC Connect String Builder")
        ' %1% appears twice, before each " - " item, so a single value given for it shows up at
        ' both points and starts each item the same way.
        h.Add("frmOdbc_Help", "INSTRUCTIONS: To create a new connect string select your database type " & _
           "from the 'Quick Select' dropdown.%1% - If your database type is not listed " & _
           "here, find it in the 'Connect Prefix' dropdown which lists all installed " & _
           "drivers and DSN data sources.%1% - Modify the 'Connect Properties' or the " & _
           "'Connect String' as required. Click 'Test Connection' to confirm that your " & _
           "connect string works correctly.")
        h.Add("frmOdbc_QuickSelect", "Quick Select")
        h.Add("frmOdbc_ConnectPrefix", "Connect Prefix")
        h.Add("frmOdbc_ConnectProp", "Connect Properties")
        h.Add("frmOdbc_TestConnection", "Test Connection")

        '* Change Password
        h.Add("frmPwdCh_Caption", "Change Password")
        h.Add("frmPwdCh_ChOpenPwd", "Change Open Password")
        h.Add("frmPwdCh_ChModPwd", "Change Modify Password")
        h.Add("frmPwdCh_CurPwd", "Current Password")
        h.Add("frmPwdCh_NewPwd", "New Password")
        h.Add("frmPwdCh_RepeatNewPwd", "Repeat New Password")
        h.Add("frmPwdCh_ErrCurOpenPwd", "Current Open Password Invalid")
        h.Add("frmPwdCh_ErrCurModPwd", "Current Modify Password Invalid")
        h.Add("frmPwdCh_ErrMatch", "Passwords do not match")

        '* Check Password
        h.Add("frmPwdChk_Caption", "Password")
        h.Add("frmPwdChk_Label", "Password")
        h.Add("frmPwdChk_ErrPwd", "Incorrect Password")

        ' Command-line messages carry no form prefix; %1% is the model file name in the first and
        ' the unrecognised switch text in the second.
        h.Add("CmdLineErrModelNotFound", "Model file '%1%' not found.")
        h.Add("CmdLineErrSwitch", "Unknown switch: '%1%'")

        ' Tooltip keys add _ToolTip to the form and control name, so each tooltip lives beside the
        ' caption key of the control it describes.
        h.Add("frmMain_barHelp_ToolTip", "Display help")
        h.Add("frmMain_barImport_ToolTip", "Import to database/spreadsheet/file")
        h.Add("frmMain_barPreview_ToolTip", "Preview import results without importing to the output table")
        h.Add("frmMain_barModify_ToolTip", "Modify import model")
        h.Add("frmMain_barSaveAs_ToolTip", "Save import model with new filename")
        h.Add("frmMain_barSave_ToolTip", "Save import model")
        h.Add("frmMain_barOpen_ToolTip", "Open an existing import model")
        h.Add("frmMain_barNew_ToolTip", "Create a new import model")

        h.Add("frmMain_cmdViewSource_ToolTip", "View file")
        h.Add("frmMain_cmdBrowseSource_ToolTip", "Browse files")
        h.Add("frmMain_cmdViewLog_ToolTip", "View file")
        h.Add("frmMain_cmdBrowseLog_ToolTip", "Browse files")
        h.Add("frmMain_cmdWhereEdit_ToolTip", "Edit Filter")
        h.Add("frmMain_cmdViewTable_ToolTip", "View Output Table")
        ' frmMain_barViewTable_ToolTip and frmMain_cmdViewTable_ToolTip are separate keys with
        ' nearly the same text, so changing one leaves the other as it is.
        h.Add("frmMain_barViewTable_ToolTip", "View output table")
        h.Add("frmMain_cmdAutomation_ToolTip", "Edit Automation")

        h.Add("frmMain_lblOutput", "Output")

        'fixed data importer
        h.Add("iwiFixed_Label3", "Source File  -  Select text to create field  -  Ctrl-Select to change field  -  Right Click to create marker")
        h.Add("iwiFixed_Label8", "Marker Characters:")
        h.Add("iwiFixed_Label10", "matches non-space")
        h.Add("iwiFixed_Label11", "matches A-Z")
        h.Add("iwiFixed_Label13", "matches 0-9")
        h.Add("iwiFixed_Label15", "matches space")
        h.Add("iwiFixed_Label6", "Color coding:")
        h.Add("iwiFixed_Label1", "Current Marker")
        h.Add("iwiFixed_Label4", "Current Field")
        h.Add("iwiFixed_Label5", "Discarded Line")
        h.Add("iwiFixed_Label7", "Remainder")

        h.Add("iwiFixed_propChineseChars", "Chinese Chars")
        h.Add("iwiFixed_propChineseChars_ToolTip", "When set to true Chinese characters take two character positions.")

        h.Add("iwiFixed_propPdfEnabled", "Pdf Enabled")
        h.Add("iwiFixed_propPdfEnabled_ToolTip", "Import text from PDF files.")

        h.Add("iwiFixed_propPdfCharSpacing", "Pdf Character Spacing")
        ' The help text makes 0 mean automatic character spacing; any other value sets a fixed
        ' spacing.
        h.Add("iwiFixed_propPdfCharSpacing_ToolTip", "Sets the fixed character spacing for PDF files. Set to 0 for automatic.")

        'model editor
        h.Add("iwiBase_ctlModel_lblProperties", "Properties")
        h.Add("iwiBase_ctlModel_TabPage1", "Fields and Markers")
        h.Add("iwiBase_ctlModel_TabPage2", "Grouped by Marker")
        h.Add("iwiBase_ctlModel_LabelImportDefinition", "Import Definition")
        h.Add("iwiBase_ctlModel_btnPreview", "&Preview")
        ' The key names the control and the value is its caption, and the two need not agree: the
        ' btnClose control here is captioned Ok.
        h.Add("iwiBase_ctlModel_btnClose", "Ok")
        h.Add("iwiBase_ctlModel_btnHelp", "&Help")
        h.Add("iwiBase_ctlModel_btnAddMarker", "Add Marker")
        h.Add("iwiBase_ctlModel_btnAddField", "Add Field")
        h.Add("iwiBase_ctlModel_btnCopy", "Copy")
        h.Add("iwiBase_ctlModel_btnDelete", "Delete")

        h.Add("iwiBase_ctlModel_btnAddMarker_ToolTip", "Add new marker to model")
        h.Add("iwiBase_ctlModel_btnAddField_ToolTip", "Add new field to model")
        h.Add("iwiBase_ctlModel_btnCopy_ToolTip", "Copy selected item")
        h.Add("iwiBase_ctlModel_btnDelete_ToolTip", "Delete selected item")

        h.Add("iwiBase_ctlModel_gridMarkers", "Markers")
        h.Add("iwiBase_ctlModel_gridFields", "Fields")
        h.Add("iwiBase_ctlModel_gridFieldsWoMarker", "Fields without Marker")

        'import.vb
        h.Add("frmImport_title", "Importing")
        h.Add("frmImport_cmdTable", "Table")
        h.Add("frmImport_ToolTip", "View output table")
        h.Add("frmImport_cmdCancel", "Cancel")
        h.Add("frmImport_lblMessages", "Messages")
        h.Add("frmImport_Label2", "On completion:")
        h.Add("frmImport_chkViewTable", "Show output table")
        h.Add("frmImport_chkCloseWindow", "Close this window")

        h.Add("frmImport_lblTop_BuildIndex", "Building update index...")
        h.Add("frmImport_lblTop_Init", "Initializing...")

        ' The four status keys hold separate fragments: status1 a record count, status2 three
        ' counts, status3 one file name and status4 a file count. With 120 records, of which 100
        ' were inserted, 15 updated and 5 dropped, status1 and status2 read 120 records processed
        ' and (100 inserted, 15 updated, 5 dropped).
        h.Add("frmImport_status1", "%1% records processed")
        h.Add("frmImport_status2", "(%1% inserted, %2% updated, %3% dropped)")
        h.Add("frmImport_status3", "from file %1%")
        h.Add("frmImport_status4", "from %1% files")

        h.Add("frmImport_statusCancelled", "Import cancelled:")
        h.Add("frmImport_statusCompleted", "Import completed:")
        h.Add("frmImport_statusWarnings", "Import completed with warnings:")
        h.Add("frmImport_statusFailed", "Import failed")

        h.Add("frmImport_progressFile", "Importing File:")
        h.Add("frmImport_progressRecProcessed", "Records Processed:")
        ' The three counts come in the same order as in frmImport_status2, inserted, updated,
        ' dropped, so the same three values fill both texts.
        h.Add("frmImport_progressInsUpdDrop", "Inserted:%1% Updated:%2% Dropped:%3%")

        h.Add("frmImport_progressSpeed", "Speed: %1% records/second")
        h.Add("frmImport_progressElapsedTime", "Elapsed Time:")
        h.Add("frmImport_progressTimeRemaining", "Time Remaining:")

        h.Add("frmImport_progressFileNofMFiles", "Now importing file %1% of %2% files") 'i.e. Now importing file 1 of 6 files

        '-----------------------------------------------------------------------
        'misc dialogs
        '-----------------------------------------------------------------------
        h.Add("frmRegister_cmdRemove", "&Remove")

        '* PREFERENCES
        h.Add("frmPrefs_title", "Preferences")
        ' "%1" here has no closing %, so it is not a %n% token; it is shown as written to tell the
        ' user where the file name goes in the editor command line.
        h.Add("frmPrefs_Label1", "External text editor command line (use %1 For filename To open)")
        h.Add("frmPrefs_Label3", "Font For Fixed Design:")

        h.Add("frmPrefs_GroupBox1", "On import completion")
        h.Add("frmPrefs_chkViewTable", "Show output table")
        h.Add("frmPrefs_chkCloseWindow", "Close import window")

        h.Add("frmPrefs_GroupBox2", "Automatic Updates")
        h.Add("frmPrefs_chkAutoUpdate", "Automatically check For updated versions Of Import Wizard.")
        h.Add("frmPrefs_chkAutoError", "Automatically send fatal error reports for Import Wizard")
        h.Add("frmPrefs_chkAutoUsage", "Automatically send feature usage data For Import Wizard")
        h.Add("frmPrefs_Label2", "vendor.example uses error reports and usage data to improve Import Wizard functionality, and treads all information as confidential.")

        'Table viewer
        h.Add("frmTableViewer_title", "Table Viewer")

        'property control
        h.Add("propCat_MainField", "Main Field Properties")
        h.Add("propCat_Input", "Input")
        h.Add("propCat_Output", "Output")
        h.Add("propCat_Repeat", "Repeat")
        h.Add("propCat_Split", "Split Field By Delimiter")
        h.Add("propCat_Formula", "Formula")
        h.Add("propCat_Mandatory", "Mandatory")
        h.Add("propCat_Security", "Security")
        h.Add("propCat_Server", "Server")
        h.Add("propCat_SqlSetup", "SQL Setup")
        h.Add("propCat_Optional", "Optional")
        h.Add("propImportProperties", "Import Properties")
        h.Add("propOutputFile", "Output File")
        h.Add("propExcelFile", "Excel File")
        h.Add("propDatabaseFile", "Database File")
        h.Add("propTableName", "Table Name")
        h.Add("propUsername", "Username")
        h.Add("propPassword", "Password")
        h.Add("propTableAction", "Table Action")
        ' The four table actions match the warnings and errors above by their texts:
        ' ActionConfirmDrop to E130, ActionDrop to W225 and ActionEmpty to W224, while Append
        ' leaves the existing table in place.
        h.Add("propTableAction_ToolTip", "This action is performed before import is started.")
        h.Add("propTableAction_ActionConfirmDrop", "Confirm create new table")
        h.Add("propTableAction_ActionDrop", "Create new table")
        h.Add("propTableAction_ActionEmpty", "Empty existing table")
        h.Add("propTableAction_ActionAppend", "Append to table")
        h.Add("propRecordAction", "Record Action")
        h.Add("propRecordAction_ToolTip", "This action is preformed fore each imported record.")
        ' The three record actions match E143, E144 and W223 for Update and W222 for Insert;
        ' UpdateInsert is described as trying Update first and falling back to Insert.
        h.Add("propRecordAction_ActionInsert", "Insert (add to end of table)")
        h.Add("propRecordAction_ActionUpdate", "Update (using update key fields)")
        h.Add("propRecordAction_ActionUpdateInsert", "First Update, if fail then Insert")

        'Wizard
        h.Add("frmNew_txtPdf", "&PDF - Import text from PDF file(s)")
        h.Add("frmNew_txtWhole", "&Whole File - Import whole files into a field of a database table.")
        h.Add("frmNew_Label1", "File Preview")

        'Import
        h.Add("iwiBase_Import_dgColLine", "Line")
        h.Add("iwiBase_Import_dgColTime", "Time")
        h.Add("iwiBase_Import_dgColType", "Type")
        h.Add("iwiBase_Import_dgColMsg", "Message")
        h.Add("iwiBase_Import_LogMsgFinished", "File import finished, %1% records processed.")
        ' Three values: file number, file count and name, so the second of six files named
        ' data.txt gives Opening file 2 of 6: data.txt.
        h.Add("iwiBase_Import_LogMsgFileOpen", "Opening file %1% of %2%: %3%")
        h.Add("iwiBase_Import_LogMsgImportCompleted", "Import completed, %1% records processed")

        'other
        h.Add("frmSplash_cmdReg", "Enter Registation Code")
        h.Add("frmSplash_cmdOrderInfo", "Ordering Info")

        'marker & field
        h.Add("iwiBase_Marker_MarkerProp", "Marker '%1%' Properties")
        ' %1% takes the marker or field name: a field named Price gives Field 'Price' Properties.
        h.Add("iwiBase_Field_FieldProp", "Field '%1%' Properties")

        'formula combo
        h.Add("FormulaEvalEnum_OnAppendLast", "On Append, After Properties")
        ' The four evaluation choices combine two moments, On Load and On Append, with two orders,
        ' before or after the other properties; propFormulaEvalHelp describes the same setting.
        h.Add("FormulaEvalEnum_OnAppendFirst", "On Append, Before Properties")
        h.Add("FormulaEvalEnum_OnLoadLast", "On Load, After Properties")
        h.Add("FormulaEvalEnum_OnLoadFirst", "On Load, Before Properties")

        'automation combo
        h.Add("iwModel_OnImportNone", "No Automation")

        'iwiXml
        h.Add("iwiXml_cmdBuildModel", "Build Model")
        h.Add("iwiXml_Label1", "XML File Structure")

        'Automation
        h.Add("frmAutomation_Title", "Automation")
        ' Labels 1 and 2 refer to a single file being imported, labels 3 to 5 to the whole import.
        h.Add("frmAutomation_Label1", "On File Imported OK")
        h.Add("frmAutomation_Label2", "On File Imported with Warnings")
        h.Add("frmAutomation_Label3", "On Import Failed Execute")
        h.Add("frmAutomation_Label4", "On Import Completed OK Execute")
        h.Add("frmAutomation_Label5", "On Import Completed with Warnings Execute")

        'frmImportPreview
        h.Add("frmImportPreview_records", "records")
    End Sub

End Module
