Imports Microsoft.WindowsCE.Forms

Partial Class WizardForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelWizard As System.Windows.Forms.Label
    Friend WithEvents LabelPlanName As System.Windows.Forms.Label
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox
    Friend WithEvents TreeViewWizard As System.Windows.Forms.TreeView
    Friend WithEvents PanelDays As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxSunday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMonday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTuesday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxWednesday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxThursday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFriday As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSaturday As System.Windows.Forms.CheckBox
    Friend WithEvents PanelTimeframe As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1Month As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2Months As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3Months As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6Months As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9Months As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1Year As System.Windows.Forms.RadioButton
    Friend WithEvents TextBoxDetails As System.Windows.Forms.TextBox
    Friend WithEvents MainMenuSIP As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As InputPanel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelWizard = New System.Windows.Forms.Label
        Me.LabelPlanName = New System.Windows.Forms.Label
        Me.TextBoxName = New System.Windows.Forms.TextBox
        Me.TreeViewWizard = New System.Windows.Forms.TreeView
        Me.PanelDays = New System.Windows.Forms.Panel
        Me.CheckBoxSunday = New System.Windows.Forms.CheckBox
        Me.CheckBoxMonday = New System.Windows.Forms.CheckBox
        Me.CheckBoxTuesday = New System.Windows.Forms.CheckBox
        Me.CheckBoxWednesday = New System.Windows.Forms.CheckBox
        Me.CheckBoxThursday = New System.Windows.Forms.CheckBox
        Me.CheckBoxFriday = New System.Windows.Forms.CheckBox
        Me.CheckBoxSaturday = New System.Windows.Forms.CheckBox
        Me.PanelTimeframe = New System.Windows.Forms.Panel
        Me.RadioButton1Month = New System.Windows.Forms.RadioButton
        Me.RadioButton2Months = New System.Windows.Forms.RadioButton
        Me.RadioButton3Months = New System.Windows.Forms.RadioButton
        Me.RadioButton6Months = New System.Windows.Forms.RadioButton
        Me.RadioButton9Months = New System.Windows.Forms.RadioButton
        Me.RadioButton1Year = New System.Windows.Forms.RadioButton
        Me.TextBoxDetails = New System.Windows.Forms.TextBox
        Me.MainMenuSIP = New System.Windows.Forms.MainMenu
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.LabelWizard.Parent = Me
        Me.LabelPlanName.Parent = Me
        Me.TextBoxName.Parent = Me
        Me.TreeViewWizard.Parent = Me
        Me.PanelDays.Parent = Me
        Me.PanelTimeframe.Parent = Me
        Me.TextBoxDetails.Parent = Me
        Me.CheckBoxSunday.Parent = Me.PanelDays
        Me.CheckBoxMonday.Parent = Me.PanelDays
        Me.CheckBoxTuesday.Parent = Me.PanelDays
        Me.CheckBoxWednesday.Parent = Me.PanelDays
        Me.CheckBoxThursday.Parent = Me.PanelDays
        Me.CheckBoxFriday.Parent = Me.PanelDays
        Me.CheckBoxSaturday.Parent = Me.PanelDays
        Me.RadioButton1Month.Parent = Me.PanelTimeframe
        Me.RadioButton2Months.Parent = Me.PanelTimeframe
        Me.RadioButton3Months.Parent = Me.PanelTimeframe
        Me.RadioButton6Months.Parent = Me.PanelTimeframe
        Me.RadioButton9Months.Parent = Me.PanelTimeframe
        Me.RadioButton1Year.Parent = Me.PanelTimeframe
        '
        'LabelWizard
        '
        Me.LabelWizard.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelWizard.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LabelWizard.Bounds = New Drawing.Rectangle(4 * g_nResScaler, 4 * g_nResScaler, 192 * g_nResScaler, 20 * g_nResScaler)
        Me.LabelWizard.Text = "Bible Reading Plan Builder"
        '
        'LabelPlanName
        '
        Me.LabelPlanName.Bounds = New Drawing.Rectangle(4 * g_nResScaler, 32 * g_nResScaler, 68 * g_nResScaler, 16 * g_nResScaler)
        Me.LabelPlanName.Text = "Plan Name"
        '
        'TextBoxName
        '
        Me.TextBoxName.Bounds = New Drawing.Rectangle(72 * g_nResScaler, 28 * g_nResScaler, 164 * g_nResScaler, 22 * g_nResScaler)
        Me.TextBoxName.Text = ""
        '
        'TreeViewWizard
        '
        Me.TreeViewWizard.CheckBoxes = True
        Me.TreeViewWizard.ImageIndex = -1
        Me.TreeViewWizard.SelectedImageIndex = -1
        Me.TreeViewWizard.ShowRootLines = False
        Me.TreeViewWizard.Bounds = New Drawing.Rectangle(4 * g_nResScaler, 54 * g_nResScaler, 144 * g_nResScaler, 112 * g_nResScaler)
        '
        'PanelDays
        '
        Me.PanelDays.Bounds = New Drawing.Rectangle(152 * g_nResScaler, 54 * g_nResScaler, 84 * g_nResScaler, 112 * g_nResScaler)
        '
        'CheckBoxSunday
        '
        Me.CheckBoxSunday.Bounds = New Drawing.Rectangle(0, 2 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxSunday.Text = "Sunday"
        '
        'CheckBoxMonday
        '
        Me.CheckBoxMonday.Bounds = New Drawing.Rectangle(0, 16 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxMonday.Text = "Monday"
        '
        'CheckBoxTuesday
        '
        Me.CheckBoxTuesday.Bounds = New Drawing.Rectangle(0, 32 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxTuesday.Text = "Tuesday"
        '
        'CheckBoxWednesday
        '
        Me.CheckBoxWednesday.Bounds = New Drawing.Rectangle(0, 48 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxWednesday.Text = "Wednesday"
        '
        'CheckBoxThursday
        '
        Me.CheckBoxThursday.Bounds = New Drawing.Rectangle(0, 64 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxThursday.Text = "Thursday"
        '
        'CheckBoxFriday
        '
        Me.CheckBoxFriday.Bounds = New Drawing.Rectangle(0, 80 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxFriday.Text = "Friday"
        '
        'CheckBoxSaturday
        '
        Me.CheckBoxSaturday.Bounds = New Drawing.Rectangle(0, 96 * g_nResScaler, 84 * g_nResScaler, 16 * g_nResScaler)
        Me.CheckBoxSaturday.Text = "Saturday"
        '
        'PanelTimeframe
        '
        Me.PanelTimeframe.Bounds = New Drawing.Rectangle(8 * g_nResScaler, 170 * g_nResScaler, 232 * g_nResScaler, 40 * g_nResScaler)
        '
        'RadioButton1Month
        '
        Me.RadioButton1Month.Bounds = New Drawing.Rectangle(0, 0, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton1Month.Text = "1 Month"
        '
        'RadioButton2Months
        '
        Me.RadioButton2Months.Bounds = New Drawing.Rectangle(76 * g_nResScaler, 0, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton2Months.Text = "2 Months"
        '
        'RadioButton3Months
        '
        Me.RadioButton3Months.Bounds = New Drawing.Rectangle(156 * g_nResScaler, 0, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton3Months.Text = "3 Months"
        '
        'RadioButton6Months
        '
        Me.RadioButton6Months.Bounds = New Drawing.Rectangle(0, 20 * g_nResScaler, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton6Months.Text = "6 Months"
        '
        'RadioButton9Months
        '
        Me.RadioButton9Months.Bounds = New Drawing.Rectangle(76 * g_nResScaler, 20 * g_nResScaler, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton9Months.Text = "9 Months"
        '
        'RadioButton1Year
        '
        Me.RadioButton1Year.Bounds = New Drawing.Rectangle(156 * g_nResScaler, 20 * g_nResScaler, 76 * g_nResScaler, 16 * g_nResScaler)
        Me.RadioButton1Year.Text = "1 Year"
        '
        'TextBoxDetails
        '
        Me.TextBoxDetails.Multiline = True
        Me.TextBoxDetails.ReadOnly = True
        Me.TextBoxDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxDetails.Bounds = New Drawing.Rectangle(4 * g_nResScaler, 210 * g_nResScaler, 232 * g_nResScaler, 80 * g_nResScaler)
        Me.TextBoxDetails.Text = ""
        '
        'WizardForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240 * g_nResScaler, 293 * g_nResScaler)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenuSIP
        Me.MinimizeBox = False


    End Sub

End Class
