Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultWizardForm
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

    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents WizardPage1Property As NorlaTro.WizardPage
    Friend WithEvents WizardPage2Property As NorlaTro.WizardPage
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents S1Label As System.Windows.Forms.Label
    Public WithEvents S0Label As System.Windows.Forms.Label
    Public WithEvents MethodLabel As System.Windows.Forms.Label
    Friend WithEvents Option2Button As System.Windows.Forms.RadioButton
    Friend WithEvents Option1Button As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPage3Property As NorlaTro.WizardPage
    Public WithEvents ParamsLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents Par1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents Par4TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Par3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Par2TextBox As System.Windows.Forms.TextBox
    Public WithEvents Layout1ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents YLabel As System.Windows.Forms.Label
    Friend WithEvents Label3Property As System.Windows.Forms.Label
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
