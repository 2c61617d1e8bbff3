Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultShapeForm2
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents FirstWizardPage As NorlaTro.WizardPage
    Friend WithEvents OptionsColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionsColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionsColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents ShapeTypeCombo As System.Windows.Forms.ComboBox
    Public WithEvents SizeLabel1 As System.Windows.Forms.Label
    Public WithEvents SizeLabel0 As System.Windows.Forms.Label
    Friend WithEvents SecondWizardPage As NorlaTro.WizardPage
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents MCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ZCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents SizeLabel2 As System.Windows.Forms.Label
    Friend WithEvents ReferenceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ReferenceButton As System.Windows.Forms.Button
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Public WithEvents FieldsLabel As System.Windows.Forms.Label
    Friend WithEvents AttributeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GridColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedFieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
