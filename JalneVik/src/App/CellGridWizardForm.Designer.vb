Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CellGridWizardForm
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
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Friend WithEvents ThirdPage As NorlaTro.WizardPage
    Friend WithEvents WidthGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents PolygonOption As System.Windows.Forms.RadioButton
    Friend WithEvents PolylineOption As System.Windows.Forms.RadioButton
    Public WithEvents Step3Label As System.Windows.Forms.Label
    Public WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents ChangeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents YMinLabel As System.Windows.Forms.Label
    Friend WithEvents XMaxLabel As System.Windows.Forms.Label
    Friend WithEvents XMinLabel As System.Windows.Forms.Label
    Friend WithEvents YMaxLabel As System.Windows.Forms.Label
    Friend WithEvents YMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XMinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Public WithEvents SubtitleLabel As System.Windows.Forms.Label
    Friend WithEvents CellUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents YButton As System.Windows.Forms.Button
    Friend WithEvents XButton As System.Windows.Forms.Button
    Friend WithEvents OutLabel As System.Windows.Forms.Label
    Friend WithEvents InLabel As System.Windows.Forms.Label
    Friend WithEvents C2Label As System.Windows.Forms.Label
    Friend WithEvents OutCSButton As System.Windows.Forms.Button
    Friend WithEvents C1Label As System.Windows.Forms.Label
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
