Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class ShapeWizardForm3
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Friend WithEvents PageOne As NorlaTro.WizardPage
    Friend WithEvents TextColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents StepOneLabel As System.Windows.Forms.Label
    Public WithEvents StepZeroLabel As System.Windows.Forms.Label
    Friend WithEvents PageTwo As NorlaTro.WizardPage
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FieldGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedFieldColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
