' A modal form that configures an Excel import. It opens the source workbook through DAO, lists
' its tables as selectable ranges, and copies the user's range, field-name line, character and
' case choices into the model's input object. Each change reloads the file selector preview with
' False. The Build button sets the lines to skip and loads with True. A shared flag keeps these
' handlers quiet while controls are filled in code.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class iwiExcel_frmDesign
	Inherits System.Windows.Forms.Form
	Private m_iwi As iwiExcel
	
	'-----------------------------------------------------------------------
	' standard stuff
	'-----------------------------------------------------------------------
	
	Private m_impwiz As ImportWizardSDK
	Private m_dao As dao.DBEngine
	Private m_db As dao.Database
	''' <summary>
	''' Starts True so that control events raised while the form fills its controls neither write
	''' back to m_iwi nor trigger a reload.
	''' </summary>
	Private m_dontupdate As Boolean = True
	
	Friend Sub New()
		InitializeComponent()
	End Sub
	
	'-----------------------------------------------------------------------
	' standard stuff
	'-----------------------------------------------------------------------
	
	Friend Sub ShowForm(ByRef impwiz As ImportWizardSDK)
		On Error Resume Next
		' These must be set before ShowDialog, because Form_Load reads both m_impwiz and m_iwi.
		m_impwiz = impwiz
		m_iwi = m_impwiz.m_model.Input
		Me.ShowDialog()
	End Sub
	
	Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		basHelp.Help_ProviderSetup(Me, HelpProvider1)
		
		Me.Text = basSWLang.g_text("iwiExcelCaption")
		txtHelp.Text = basSWLang.g_text("iwiExcelHelp")

		txtExcelRange_Init()
		Me.Refresh()
		ctlModel.Init(m_impwiz, True)
		ctlFile.FileSel_Init(ctlModel, m_iwi, New iwiExcel_Feeder)
        ctlModel.txtModel_SelectFirstField()
		m_dontupdate = False
	End Sub
	
	Private Sub txtExcelRange_Init()
		' populate the option list with the table names in the source file
		
		On Error Resume Next
		
		m_dontupdate = True
		m_dao = New dao.DBEngine
		' Opens the first openable source file with Exclusive False and ReadOnly True. HDR=NO
		' keeps the first row as data, and IMEX=1 reads mixed-type columns as text.
		m_db = m_dao.OpenDatabase(m_iwi.SourceFileFirstCanOpen, CObj(False), CObj(True), "Excel 8.0; HDR=NO; IMEX=1;")
		
		txtExcelRange.Items.Clear()
		
		Dim td As dao.TableDef
		
		' Each TableDef here is a worksheet or named range of the workbook, offered as a choice
		' for the range.
		For	Each td In m_db.TableDefs
			txtExcelRange.Items.Add((td.Name))
		Next td
		txtExcelRange.Text = m_iwi.m_ExcelRange
		txtFieldNameLine.Value = m_iwi.m_FieldNameLine
		txtFieldNameChars.SelectedIndex = m_iwi.m_FieldNameChars
		txtFieldNameCase.SelectedIndex = m_iwi.m_FieldNameCase

		m_dontupdate = False
	End Sub
	
	Private Sub txtExcelRange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExcelRange.TextChanged
		On Error Resume Next
		If m_dontupdate Then Exit Sub
		
		m_iwi.m_ExcelRange = txtExcelRange.Text
		ctlFile.FileSel_Load(False)
	End Sub
	
	Private Sub cmdBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuild.Click
		On Error Resume Next

		m_iwi.m_SkipNumLines = m_iwi.m_FieldNameLine
		ctlFile.FileSel_Load(True)
	End Sub
	
	Private Sub txtFieldnamesLineno_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNameLine.ValueChanged
		On Error Resume Next
		If m_dontupdate Then Exit Sub
		
		m_iwi.m_FieldNameLine = CInt(txtFieldNameLine.Value)
		ctlFile.FileSel_Load(False)
	End Sub
	
	Private Sub txtFieldNameChars_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNameChars.SelectedIndexChanged
		On Error Resume Next
		If m_dontupdate Then Exit Sub
		
		m_iwi.m_FieldNameChars = txtFieldNameChars.SelectedIndex
		ctlFile.FileSel_Load(False)
	End Sub
	
	Private Sub txtFieldNameCase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldNameCase.SelectedIndexChanged
		On Error Resume Next
		If m_dontupdate Then Exit Sub
		
		m_iwi.m_FieldNameCase = txtFieldNameCase.SelectedIndex
		ctlFile.FileSel_Load(False)
	End Sub
End Class
