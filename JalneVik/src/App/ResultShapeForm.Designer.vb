Imports System.ComponentModel

Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResultShapeForm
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

    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Public WithEvents FirstStepButton As System.Windows.Forms.Button
    Public WithEvents BackButton As System.Windows.Forms.Button
    Public WithEvents SecondListBox As System.Windows.Forms.ListBox
    Public WithEvents FirstListBox As System.Windows.Forms.ListBox
    Public WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents FirstColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThirdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Public WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents ResetButton As System.Windows.Forms.Button
    Public WithEvents PreviousStepButton As System.Windows.Forms.Button
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
