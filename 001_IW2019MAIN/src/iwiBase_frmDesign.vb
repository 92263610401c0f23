''' <summary>
''' Modal designer dialog for an import wizard. ShowForm stores the wizard, casts its model input to
''' iwiHtml and shows the form. The casted value must be an iwiHtml or CType throws. ShowForm must
''' run before the dialog loads, because Form_Load hands m_impwiz to the model control. Form_Load
''' then gives the control one shared empty list as both its menu and toolbar definitions, and
''' selects the first field.
''' </summary>
Friend Class iwiBase_frmDesign
    Private m_iwi As iwiHtml

    Private m_impwiz As ImportWizardSDK

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Friend Overloads Sub ShowForm(ByRef impwiz As ImportWizardSDK)
        Me.m_impwiz = impwiz
        Me.m_iwi = CType(m_impwiz.m_model.Input, iwiHtml)
        Me.ShowDialog()
    End Sub

    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ctlModel_init()
        Me.Text = "TODO Import Designer"
        Me.txtHelp.Text = "TODO help text here"
        Me.ctlModel.txtModel_SelectFirstField()
    End Sub

    Private Sub ctlModel_init()
        ' init the model display control
        ctlModel.Init(m_impwiz) ' pass in model to display from import wizard
        Dim Arr As New ArrayList
        ctlModel.ContextMenuDefinition = Arr
        ctlModel.ToolBarDefinition = Arr
        ctlModel.txtModel_SelectFirstField()
    End Sub


End Class
