' Edits either a row-filter formula or a field formula/regular expression, testing it against
' sample data as the user types. The shared entry points create the form, set its mode and target
' field, and call Dialog_private, which fills one grid with a sample value per input field and
' another with the catalogue of functions and operators, then shows the form modally and copies
' the text back on OK. Each change to the formula text either switches to the regex panel, where
' the text is parsed and matched against a test string, or raises a recalculation flag that the
' timer turns into a compile-and-run of the formula. Edited sample values flow through a DataTable
' event into the same field objects the compiler receives. Preview briefly writes the edited text
' into the model or field, runs the import preview, and puts the saved original back.
Imports System.Text.RegularExpressions

Partial Friend Class frmEditFormula
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Target of a field formula edit. It is set by DialogFormula and left Nothing by DialogFilter,
    ''' and cmdPreview_Click writes into it temporarily.
    ''' </summary>
    Private m_Field As iwiBase_Field

    ''' <summary>
    ''' Interval in milliseconds for Timer1, so formula re-evaluation runs at most about four times
    ''' a second however fast the text changes.
    ''' </summary>
    Const TIMER_INTERVAL As Integer = 250

    ''' <summary>
    ''' Shared by txtFormula_TextChanged and txtFieldNo_ValueChanged. Each of them changes controls
    ''' whose events reach the other, and this flag makes the nested call return at once.
    ''' </summary>
    Dim m_noupdates As Boolean = False ' set to true to block new-page processing

    ''' <summary>
    ''' Set by the shared entry points before Dialog_private runs. It selects the captions, whether
    ''' "//" text switches to the regex panel, and what Preview patches.
    ''' </summary>
    Friend m_Mode As ModeEnum

    ''' <summary>
    ''' Text the dialog opened with. cmdPreview_Click restores the model or field to it after each
    ''' preview, so only OK commits an edit.
    ''' </summary>
    Friend m_OldFormula As String

    Friend Enum ModeEnum
        Filter = 1
        FormulaOrRegex = 2
        Regex = 3
    End Enum

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns True on OK, and formula then holds the new text; on cancel formula is unchanged. The
    ''' form is disposed once the modal call returns.
    ''' </summary>
    Friend Shared Function DialogFilter(ByVal impwiz As ImportWizardSDK, ByRef formula As String) As Boolean
        Dim f As frmEditFormula = New frmEditFormula

        f.m_Mode = frmEditFormula.ModeEnum.Filter
        f.m_Field = Nothing

        DialogFilter = f.Dialog_private(impwiz, formula)

        f.Dispose()
    End Function


    ''' <summary>
    ''' Same flow as DialogFilter, but the field is kept so that Preview can apply the edited
    ''' formula to it temporarily.
    ''' </summary>
    Friend Shared Function DialogFormula(ByVal impwiz As ImportWizardSDK, ByRef fld As iwiBase_Field, ByRef formula As String) As Boolean
        Dim f As frmEditFormula = New frmEditFormula

        f.m_Mode = frmEditFormula.ModeEnum.FormulaOrRegex
        f.m_Field = fld

        DialogFormula = f.Dialog_private(impwiz, formula)

        f.Dispose()
    End Function

    ''' <summary>
    ''' Kept from Dialog_private so that cmdPreview_Click can reach the model and run the preview.
    ''' </summary>
    Dim m_impwiz As ImportWizardSDK
    ''' <summary>
    ''' Returns False without showing the form when the wizard, its model or its input is missing;
    ''' formula is left untouched in that case.
    ''' </summary>
    Private Function Dialog_private(ByVal impwiz As ImportWizardSDK, ByRef formula As String) As Boolean

        If impwiz Is Nothing Then Return False
        If impwiz.m_model Is Nothing Then Return False
        If impwiz.m_model.Input Is Nothing Then Return False

        ' Dock setup
        PanelFormula.Dock = DockStyle.Fill
        ' Both panels occupy the same area; txtFormula_TextChanged toggles their Visible flags so
        ' that one shows at a time.
        PanelRegex.Dock = DockStyle.Fill

        m_impwiz = impwiz
        Dim input As iwiBase = m_impwiz.m_model.Input  ' Easy pointer to the input

        ' Save settings
        m_OldFormula = formula

        Help_ProviderSetup(Me, HelpProvider1)
        txtFormula.Text = formula

        Select Case m_Mode
            Case frmEditFormula.ModeEnum.Filter
                Me.Text = "Filter Builder"
                txtHelp.Text = "INSTRUCTIONS: Enter the formula in the Formula field, if the formula result is True then the row will be imported, if the result is False then the row will be filtered out. Double click rowheader of a Field or a Function to copy the item into the Formula. The result will update when the Formula or a Field Value is edited."
                lblFormula.Text = "Filter Formula"
            Case frmEditFormula.ModeEnum.FormulaOrRegex
                Me.Text = "Formula / Regular Expression Builder"
                txtHelp.Text = "FORMULA INSTRUCTIONS: Enter the formula in the Formula field. Double click rowheader of a Field or a Function to copy the item into the Formula. The result will update when the Formula or a Field Value is edited. " & _
                    "REGEX INSTRUCTIONS: To enter a regular expression type // (two slashes) in the Formula input box."
                lblFormula.Text = "Formula or Regular Expression  -  Type // (two slashes) to enter a Regex"
            Case frmEditFormula.ModeEnum.Regex
                Me.Text = "Regular Expression Builder"
                txtHelp.Text = "INSTRUCTIONS: To enter a regular expression type // (two slashes) in the Formula input box."
                lblFormula.Text = "Regular Expression"
        End Select

        'Init controls
        FieldGrid_Init(input)

        ' Flagging a recalculation before starting the timer makes the first tick evaluate the
        ' starting formula against the sample values.
        m_recalc = True
        Timer1.Interval = TIMER_INTERVAL
        Timer1.Enabled = True

        ' Run explicitly after the grids exist, so the panel choice and regex results reflect the
        ' starting text even if the earlier Text assignment raised no event.
        txtFormula_TextChanged(Nothing, Nothing)

        ' ShowDialog blocks until the form closes; the text is copied out only for
        ' DialogResult.OK.
        Dialog_private = (Me.ShowDialog() = DialogResult.OK)

        If Dialog_private = True Then
            ' Copy out formula
            formula = txtFormula.Text
        End If

    End Function

    ''' <summary>
    ''' Maps each script field name to its sample iwoBase_Field. ScripControl_Eval hands these
    ''' objects to the compiler and Column_Changed updates their Data, so grid edits reach the
    ''' evaluation through them.
    ''' </summary>
    Dim m_ofldHash As Hashtable
    ''' <summary>
    ''' Backing table of the field grid, with column 0 the script field name, 1 the sample value and
    ''' 2 the type word. Column_Changed reads the columns by these positions.
    ''' </summary>
    Dim m_dt As DataTable

    ''' <summary>
    ''' Builds both grids: the editable sample-value grid from the input's fields, and the read-only
    ''' catalogue of functions and operators.
    ''' </summary>
    Private Sub FieldGrid_Init(ByVal input As iwiBase)
        m_dt = New DataTable
        AddHandler m_dt.ColumnChanged, New DataColumnChangeEventHandler(AddressOf Column_Changed)

        m_dt.Columns.Add("Field", GetType(String))
        m_dt.Columns.Add("Value", GetType(Object))
        m_dt.Columns.Add("Type", GetType(String))

        m_ofldHash = New Hashtable
        If input.Fields IsNot Nothing Then
            For s As Integer = 0 To input.Fields.Length - 1
                Dim fld As iwiBase_Field = input.Fields(s)
                ' When two fields share a ScriptFieldName, only the first gets a hash entry and a
                ' grid row, which keeps the rows and entries one-to-one.
                If Not m_ofldHash.Contains(fld.ScriptFieldName) Then

                    Dim strType As String = fld.TblType

                    ' Reduces TblType to a type word by its leading letters: "T" gives Text, "N"
                    ' followed by "L" gives Long, any other "N" gives Double, "D" gives Date, and
                    ' anything else gives Text.
                    Select Case Strings.Left(strType, 1)
                        Case "T"
                            strType = "Text"
                        Case "N"
                            If Mid(strType, 2, 1) = "L" Then
                                strType = "Long"
                            Else
                                strType = "Double"
                            End If
                        Case "D"
                            strType = "Date"
                        Case Else
                            strType = "Text"
                    End Select

                    Dim ofld As New iwoBase_Field

                    ofld.Name = fld.Name
                    ' Gives each field a sample value of its type so that formulas have data to
                    ' evaluate. For example, a Long field at index 3 gets 4, a Double field there
                    ' gets 4.23, and a Text field named Qty gets "ValueOfQty".
                    Select Case strType
                        Case "Text"
                            ofld.Data = "ValueOf" & fld.Name
                        Case "Long"
                            ofld.Data = s + 1
                        Case "Double"
                            ofld.Data = s + 1.23
                        Case "Date"
                            ofld.Data = Now()
                        Case Else

                    End Select

                    m_ofldHash.Add(fld.ScriptFieldName, ofld)

                    ' The grid row carries the same key as the hash entry, which is how
                    ' Column_Changed finds the object for an edited row.
                    m_dt.Rows.Add(fld.ScriptFieldName, ofld.Data, strType)
                End If
            Next
        End If

        Dim ts As DataGridTableStyle

        ' Create a new DataGridTableStyle.
        ts = New DataGridTableStyle()

        ' The name column is read-only with a disabled textbox, since the hash lookup depends on
        ' the name staying unchanged.
        Dim col As New DataGridTextBoxColumn()
        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Field"
            .HeaderText = "Field"
            .Width = 100
            .ReadOnly = True
            .TextBox.Enabled = False
        End With

        ' Add the DataGridColumnStyle objects to the DataGrid.
        ts.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Value"
            .HeaderText = "Value"
            .Width = 100
            .ReadOnly = False
        End With
        ts.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Type"
            .HeaderText = "Type"
            .Width = 50
            .ReadOnly = True
            .TextBox.Enabled = False
        End With
        ts.GridColumnStyles.Add(col)

        '*** Insert FIELD grid style settings

        FieldGrid.TableStyles.Clear()
        FieldGrid.TableStyles.Add(ts)

        ' Tell the DataGrid to use the DataTable as its DataSource.
        Dim dv As DataView
        ' Wrapping the table in a view that forbids adding and deleting keeps grid rows aligned
        ' with m_ofldHash. FieldGrid_DoubleClick casts DataSource back to this DataView.
        dv = New DataView(m_dt)
        dv.AllowNew = False
        dv.AllowDelete = False
        dv.AllowEdit = True
        FieldGrid.DataSource = dv


        ' Catalogue entries are separated by "~~", and each entry is
        ' "command;category;description", so a description must contain neither ";" nor "~~".
        Dim s2 As String = _
            "&;" & "String;" & "Concatenation operator: 'glues' two strings together." & "~~" & _
            _
            "Left( <str> , <len> );" & "String;" & "Returns the first <len> characters of string <str>." & "~~" & _
            "Right( <str> , <len> );" & "String;" & "Returns the last <len> characters of string <str>." & "~~" & _
            "Mid( <str> , <pos> , <len> );" & "String;" & "Returns <len> characters of string <str> starting from character position <pos>. The first character is position number 1." & "~~" & _
            "Trim( <str> );" & "String;" & "Remove spaces from start and end of string <str>." & "~~" & _
            "Len( <str> );" & "String;" & "Returns the number of characters in string <str>." & "~~" & _
            "LCase( <str> );" & "String;" & "Convert string <str> to lower case." & "~~" & _
            "UCase( <str> );" & "String;" & "Convert string <str> to upper case." & "~~" & _
            "Replace( <str> , <search> , <replace>);" & "String;" & "Returns string <str> with all occurences of <search> replaced with <replace>." & "~~" & _
            "InStr( <start> , <str> , <needle>);" & "String;" & "Returns the position of the first occurrence of string <needle> in string <str>. The optional argument <start> sets the starting position for each search. If omitted, search begins at the first character position. Returns 0 if no match was found." & "~~" & _
            "Asc( <str> );" & "String;" & "Returns an Integer representing the character code corresponding to the first letter in string <str>." & "~~" & _
            "Chr( <charcode> );" & "String;" & "Returns a String containing the character associated with the character code <charcode>." & "~~" & _
            "DateSerial( <year> , <month> , <day> );" & "Date;" & "Returns a Date for a specified <year>, <month>, and <day>." & "~~" & _
            "DateValue( <date> );" & "Date;" & "Returns a Date. The <date> argument is normally a string expression representing a date from January 1, 100 through December 31, 9999. However, date can also be any expression that can represent a date, a time, or both a date and time, in that range." & "~~" & _
            "Year( <date> );" & "Date;" & "Returns an Integer specifying the year." & "~~" & _
            "Month( <date> );" & "Date;" & "Returns an Integer specifying the month." & "~~" & _
            "Day( <date> );" & "Date;" & "Returns an Integer specifying the day." & "~~" & _
            "Hour( <date> );" & "Date;" & "Returns an Integer specifying the hour." & "~~" & _
            "Minute( <date> );" & "Date;" & "Returns an Integer specifying the minutes." & "~~" & _
            "Second( <date> );" & "Date;" & "Returns an Integer specifying the seconds." & "~~" & _
            "Now();" & "Date;" & "Returns current date and time according your computer’s system date and time." & "~~" & _
            "Date();" & "Date;" & "Returns current date according your computer’s system date and time." & "~~" & _
            "Time();" & "Date;" & "Returns current time according your computer’s system date and time." & "~~" & _
            "+;" & "Math;" & "Addition operator." & "~~" & _
            "-;" & "Math;" & "Subtraction operator." & "~~" & _
            "*;" & "Math;" & "Multiplivation operator." & "~~" & _
            "/;" & "Math;" & "Division operator." & "~~" & _
            "Int( <val> );" & "Math;" & "Get integer value of <val>." & "~~" & _
            "IIf( <expression> , <truepart> , <falsepart> );" & "Test;" & _
            "Inline if function, if <expression> evaluates to true then <truepart> is returned, otherwise <falsepart> is returned. Note that this function fails if either <expression>, <truepart>, or <falsepart> contains an error. Example: IIf(overtime_hours > 0, ""OVERTIME"", ""NO OVERTIME"")" & "~~" & _
            "IfNull( <expression> , <nullvalue> );" & "Test;" & _
            "Returns <nullvalue> if <expression> is Null, otherwise this function returns <expression>. Example: IfNull(overtime_hours, 0) This will replace empty (null) overtime values with a 0 (zero)." & "~~" & _
            "IsNull( <expression> );" & "Test;" & "Returns true if <expression> is equal (null)." & "~~" & _
            "=;" & "Test;" & "Equal to operator." & "~~" & _
            "<>;" & "Test;" & "Not equal to operator" & "~~" & _
            ">;" & "Test;" & "Greater than operator" & "~~" & _
            ">=;" & "Test;" & "Greater than or equal to operator" & "~~" & _
            "<;" & "Test;" & "Less than operator" & "~~" & _
            "<=;" & "Test;" & "Less than or equal to operator" & "~~" & _
            "And;" & "Test;" & "Logical AND operator" & "~~" & _
            "AndAlso;" & "Test;" & "Logical short-cutting AND operator" & "~~" & _
            "Or;" & "Test;" & "Logical OR operator" & "~~" & _
            "OrElse;" & "Test;" & "Logical short-cutting OR operator" & "~~" & _
            "Not;" & "Test;" & "Logical NOT operator" & "~~"

        ' The final "~~" leaves an empty trailing piece, which the Trim test below skips. Each
        ' remaining piece splits on ";" into three values, which Rows.Add assigns to Command,
        ' Category and Description in order.
        Dim s3 As String() = Split(s2, "~~")
        Dim s4 As String
        m_dt2 = New DataTable

        m_dt2.Columns.Add("Command", GetType(String))
        m_dt2.Columns.Add("Category", GetType(String))
        m_dt2.Columns.Add("Description", GetType(String))

        For Each s4 In s3
            If Trim(s4) <> "" Then m_dt2.Rows.Add(Split(s4, ";"))
        Next

        ts = New DataGridTableStyle()

        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Command"
            .HeaderText = "Function / Operator"
            .Width = 150
            .ReadOnly = True
            .TextBox.Enabled = False
        End With
        ts.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Category"
            .HeaderText = "Category"
            .Width = 50
            .ReadOnly = False
            .TextBox.Enabled = False
        End With
        ts.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn()
        With col
            .MappingName = "Description"
            .HeaderText = "Description"
            ' The description column is made as wide as the whole grid.
            .Width = DataGrid2.Width
            .ReadOnly = False
            .TextBox.Enabled = False
        End With
        ts.GridColumnStyles.Add(col)

        '*** Insert COMMANDS grid style settings
        DataGrid2.TableStyles.Clear()
        DataGrid2.TableStyles.Add(ts)
        DataGrid2.DataSource = m_dt2
        ' Called directly so the command labels show the current row's entry before any cell
        ' change.
        DataGrid2_CurrentCellChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Runs for each edited cell. It converts the Value text to the row's type word, stores the
    ''' result into the matching sample object and flags a recalculation. The static flag stops the
    ''' nested call that its own write to e.Row(1) raises.
    ''' </summary>
    Private Sub Column_Changed(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Static m_ColumnChangedReentrance As Boolean
        If m_ColumnChangedReentrance Then Return
        m_ColumnChangedReentrance = True

        Dim val As Object ' of the row type

        Try
            ' An empty entry becomes DBNull, so the formula sees a null field.
            If e.Row(1) = "" Then e.Row(1) = DBNull.Value
            val = e.Row(1)
            If val IsNot DBNull.Value Then
                ' Cast data to the right type, as specificed in the column
                Select Case CStr(e.Row(2))
                    Case "Text"
                        val = CStr(val)
                    Case "Double"
                        val = CDbl(val)
                    Case "Long"
                        val = CInt(val)
                    Case "Date"
                        val = CDate(val)
                    Case Else
                        val = CStr(val)
                End Select
            End If
        Catch ex As Exception
            g_MsgBx("Invalid field value. The field will be (null) when used in a formula.", MsgBoxStyle.OkOnly)
            val = DBNull.Value
        End Try

        Try
            ' Any exception in this store is ignored, and the sample object keeps its previous
            ' value.
            DirectCast(m_ofldHash(e.Row(0)), iwoBase_Field).Data = val
        Catch ex As Exception

        End Try

        ' Only flags the change; Timer1_Elapsed does the actual re-evaluation on its next tick.
        m_recalc = True

        m_ColumnChangedReentrance = False

    End Sub

    ''' <summary>
    ''' Backing table of the function/operator grid, filled from the catalogue string in
    ''' FieldGrid_Init.
    ''' </summary>
    Private m_dt2 As DataTable

    Private Sub FieldGrid_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldGrid.DoubleClick
        ' The row index is used against the DataView assigned in FieldGrid_Init, and column 0
        ' supplies the script field name to insert.
        Formula_InsertText(DirectCast(FieldGrid.DataSource, DataView)(FieldGrid.CurrentCell.RowNumber)(0))
    End Sub

    Private Sub DataGrid2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        Dim r As Integer = DataGrid2.CurrentCell.RowNumber
        ' Row numbers at or beyond the view's count are skipped, so no insert happens for them.
        If r < m_dt2.DefaultView.Count Then Formula_InsertText(m_dt2.DefaultView(r)(0))
    End Sub

    ''' <summary>
    ''' Shows the command text and description of the current catalogue row, or blanks them when the
    ''' row is out of range. With On Error Resume Next, a failing step is skipped rather than
    ''' raised.
    ''' </summary>
    Private Sub DataGrid2_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.CurrentCellChanged
        On Error Resume Next
        Dim r As Integer = DataGrid2.CurrentCell.RowNumber
        With m_dt2
            Dim dv As DataView = .DefaultView
            If dv IsNot Nothing AndAlso dv.Count > r Then
                With dv(r)
                    Dim dr As DataRow = .Row
                    lblCmd.Text = dr(0)
                    lblCmdHelp.Text = dr(2)
                End With
            Else
                lblCmd.Text = ""
                lblCmdHelp.Text = ""
            End If
        End With
    End Sub

    ''' <summary>
    ''' Replaces the current selection with txt. A space is added on each side where the
    ''' neighbouring character is not a separator, and the caret is then placed after the insert.
    ''' Example: in "x+y" with "+" selected (start 1, length 1), inserting "&amp;" gives "x &amp;
    ''' y", with the caret at 3.
    ''' </summary>
    Private Sub Formula_InsertText(ByVal txt As String)
        Dim txtStart As Integer
        Dim txtLen As Integer
        txt = Trim(txt)

        txtStart = txtFormula.SelectionStart
        txtLen = txtFormula.SelectionLength

        Dim s1 As String = txtFormula.Text.Substring(0, txtStart)
        Dim s2 As String = txtFormula.Text.Substring(txtStart + txtLen)

        If Len(s1) > 0 AndAlso Not Char.IsSeparator(Strings.Right(s1, 1)) Then s1 = s1 & " "
        If Len(s2) > 0 AndAlso Not Char.IsSeparator(Strings.Left(s2, 1)) Then s2 = " " & s2

        ' Assigning Text raises txtFormula_TextChanged, so the new formula is re-evaluated or
        ' re-parsed.
        txtFormula.Text = s1 & txt & s2

        txtFormula.SelectionStart = Len(s1) + Len(txt)
        txtFormula.Focus()

    End Sub

    ''' <summary>
    ''' Compiles the formula inside a generated function, runs it against the sample field objects
    ''' and shows the result in green, or the error in orange-red. A blank formula just clears the
    ''' result. The static flag blocks a nested evaluation while one is running.
    ''' </summary>
    Private Sub ScripControl_Eval()
        Static m_ScriptControlReentrance As Boolean

        If m_ScriptControlReentrance Then Return
        m_ScriptControlReentrance = True

        Try
            Dim comp As iwCompiler = New iwCompiler

            If Trim(txtFormula.Text) = "" Then
                txtResult.Text = ""
                txtResult.BackColor = System.Drawing.SystemColors.Control
            Else

                'build a function
                comp.AddFunction("Public Function f_Eval() as Object" & vbCrLf & "    Return " & txtFormula.Text & "'//Formula " & txtFormula.Text & vbCrLf & "End Function" & vbCrLf, Nothing)

                'get a list of all the field
                Dim flds(m_ofldHash.Values.Count - 1) As iwoBase_Field
                ' All sample field objects go to Compile, in Hashtable order rather than grid
                ' order.
                m_ofldHash.Values.CopyTo(flds, 0)

                'run the compiler
                Dim code As Object = comp.Compile(flds)
                ' A Nothing result from Compile means compilation failed, and comp.ErrorString
                ' describes why.
                If code Is Nothing Then
                    'report errors
                    txtResult.BackColor = System.Drawing.Color.OrangeRed
                    txtResult.Text = comp.ErrorString
                Else
                    'call the compiler
                    Dim o As Object = iwCompiler.ExecuteFunction(code, "f_Eval")
                    If o Is DBNull.Value Then
                        ' DBNull is shown as "(null)", the same wording the regex panel uses for
                        ' no value.
                        o = "(null)"
                    End If
                    txtResult.Text = o
                    txtResult.BackColor = Color.LawnGreen
                End If
            End If

        Catch e As Exception
            txtResult.BackColor = System.Drawing.Color.OrangeRed
            txtResult.Text = "ERROR: " & e.Message
        End Try

        m_ScriptControlReentrance = False
    End Sub

    ''' <summary>
    ''' Dirty flag set by formula edits, value edits and dialog start. The timer clears it before
    ''' evaluating, so several edits within one interval cause a single evaluation.
    ''' </summary>
    Dim m_recalc As Boolean
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
        If Not m_recalc Then Return
        m_recalc = False
        ScripControl_Eval()
    End Sub

    ''' <summary>
    ''' Chooses the panel for the current text. In FormulaOrRegex mode, Regex_Eval returning True
    ''' shows the regex panel, and False shows the formula panel and flags a recalculation. In Regex
    ''' mode the short-circuit skips Regex_Eval in the condition, so it is called separately inside.
    ''' </summary>
    Private Sub txtFormula_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFormula.TextChanged
        If m_noupdates Then Return
        m_noupdates = True


        If m_Mode = ModeEnum.Regex OrElse (m_Mode = frmEditFormula.ModeEnum.FormulaOrRegex AndAlso Regex_Eval()) Then
            If m_Mode = ModeEnum.Regex Then Call Regex_Eval()
            PanelFormula.Visible = False
            PanelRegex.Visible = True

            ' If parsing produced no regex, an empty pattern is assigned so that the option reads
            ' below have an object, and the syntax error is shown.
            If m_regex Is Nothing Then
                m_regex = New Regex("")
                txtRegexResults.BackColor = System.Drawing.Color.OrangeRed
                txtRegexResults.Text = "ERROR: Invalid Syntax - need at least two slashes (/) in regex."
            End If

            ' The checkboxes and field number are synced to the parsed regex. m_noupdates is still
            ' True here, so their change events return without rewriting the text.
            chkIgnoreCase.Checked = ((m_regex.Options And RegexOptions.IgnoreCase) <> 0)
            chkMultiline.Checked = ((m_regex.Options And RegexOptions.Multiline) <> 0)
            chkSingleLine.Checked = ((m_regex.Options And RegexOptions.Singleline) <> 0)
            txtFieldNo.Value = m_regexfieldno

        Else
            PanelFormula.Visible = True
            PanelRegex.Visible = False
            m_recalc = True
        End If

        m_noupdates = False
        Return


    End Sub

    ''' <summary>
    ''' Last regex parsed from the formula text by Regex_Eval.
    ''' </summary>
    Dim m_regex As Regex
    ''' <summary>
    ''' Group number whose value is the formula result, filled by reference from RegexFromFormula.
    ''' </summary>
    Dim m_regexfieldno As Integer

    ''' <summary>
    ''' The result means "treat the text as a regex". It is False when RegexFromFormula returns
    ''' Nothing, and True when it parses or when parsing throws, with the error shown. On success
    ''' the regex is matched against txtMatchString, and the chosen group and every group are
    ''' listed.
    ''' </summary>
    Private Function Regex_Eval() As Boolean
        Dim m As Match
        Dim rez As String
        Dim i As Integer

        Try
            m_regex = basTools.RegexFromFormula(txtFormula.Text, m_regexfieldno, False)
            If m_regex Is Nothing Then
                Return False
            End If
        Catch e As Exception
            txtRegexResults.BackColor = System.Drawing.Color.OrangeRed
            txtRegexResults.Text = "ERROR: " & e.Message
            Return True
        End Try

        m = m_regex.Match(txtMatchString.Text)

        rez = ""
        If Not m.Success Then
            txtRegexResults.BackColor = System.Drawing.Color.YellowGreen
            txtRegexResults.Text = "Regex does NOT match, Formula Value: (null)"
        Else
            rez = "Regex matches, Formula Value: "
            ' Example: a pattern with two capture groups gives Groups.Count 3, group 0 being the
            ' whole match. Field number 2 shows group 2 in green, while field number 3 falls into
            ' the yellow "does not exist" branch.
            If m_regexfieldno < m.Groups.Count Then
                txtRegexResults.BackColor = System.Drawing.Color.LawnGreen
                rez = rez & m.Groups(m_regexfieldno).Value
            Else
                txtRegexResults.BackColor = System.Drawing.Color.Yellow
                rez = rez & "(null) - Field " & CStr(m_regexfieldno) & " does not exist."
            End If

            For i = 0 To m.Groups.Count - 1
                rez = rez & vbCrLf & "Regex Field " & CStr(i) & ": " & m.Groups(i).Value
            Next
            txtRegexResults.Text = rez
        End If


        Return True

    End Function

    ''' <summary>
    ''' Handles the field number and the three option checkboxes by rebuilding the formula as "/",
    ''' the number if above 0, the i/m/s flags, "/" and the pattern. Example: "/i/abc" with field 1
    ''' and Multiline checked becomes "/1im/abc".
    ''' </summary>
    Private Sub txtFieldNo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNo.ValueChanged, chkIgnoreCase.CheckedChanged, chkMultiline.CheckedChanged, chkSingleLine.CheckedChanged
        If m_noupdates Then Return
        m_noupdates = True
        Dim rx As String = txtFormula.Text

        ' Everything up to the second slash is dropped. Text without a leading "/", or with no
        ' second slash, is kept whole as the pattern.
        If Strings.Left(rx, 1) = "/" Then
            Dim pos As Integer = InStr(2, rx, "/")
            If pos > 0 Then rx = Mid(rx, pos + 1)
        End If

        ' The TextChanged event this raises returns at once because m_noupdates is set, so
        ' Regex_Eval is called directly afterwards.
        txtFormula.Text = "/" & IIf(txtFieldNo.Value > 0, txtFieldNo.Value, "") & IIf(chkIgnoreCase.Checked, "i", "") & IIf(chkMultiline.Checked, "m", "") & IIf(chkSingleLine.Checked, "s", "") & "/" & rx
        Regex_Eval()
        m_noupdates = False
    End Sub


    ' HELP button
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Help_ShowForForm(Me)
    End Sub

    ''' <summary>
    ''' Puts the edited text into the model's m_Where (filter) or the field's m_Formula, runs the
    ''' import preview, then restores m_OldFormula so that previewing commits nothing. Regex mode
    ''' matches no case and does nothing.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click

        ' get current value from tempory source
        Select Case Me.m_Mode

            Case frmEditFormula.ModeEnum.Filter

                m_impwiz.m_model.m_Where = txtFormula.Text
                m_impwiz.Dialog_PreviewImport(Me)
                m_impwiz.m_model.m_Where = m_OldFormula

            Case frmEditFormula.ModeEnum.FormulaOrRegex

                m_Field.m_Formula = txtFormula.Text
                m_impwiz.Dialog_PreviewImport(Me)
                m_Field.m_Formula = m_OldFormula

        End Select

    End Sub
End Class
