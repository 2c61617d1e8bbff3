Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShapeWizardForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents WizardPageOne As NorlaTro.WizardPage
    Friend WithEvents ListColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListColumnThree As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Friend WithEvents WizardPageTwo As NorlaTro.WizardPage
    Public WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents ShapeGrid As System.Windows.Forms.DataGridView
    Friend WithEvents OptionsList As System.Windows.Forms.ListBox
    Friend WithEvents FieldsList As System.Windows.Forms.ListBox
    Friend WithEvents GridColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumnThree As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GridColumnFour As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
