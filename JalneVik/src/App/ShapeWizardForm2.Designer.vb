Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ShapeWizardForm2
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

    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents CmdResultShape As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents WidthGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents XTextBox As System.Windows.Forms.TextBox
    Public WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents CellUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents OutLabel As System.Windows.Forms.Label
    Friend WithEvents C2Label As System.Windows.Forms.Label
    Friend WithEvents OutCsButton As System.Windows.Forms.Button
    Public WithEvents ShapeLabel As System.Windows.Forms.Label
    Friend WithEvents ShapeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents YMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YMaxLabel As System.Windows.Forms.Label
    Friend WithEvents YMinLabel As System.Windows.Forms.Label
    Friend WithEvents XMaxLabel As System.Windows.Forms.Label
    Friend WithEvents XMinLabel As System.Windows.Forms.Label
    Friend WithEvents ChangeCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents PromptLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
    Public WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents OrientationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PointyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FlatRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ShapePictureBox As System.Windows.Forms.PictureBox
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
