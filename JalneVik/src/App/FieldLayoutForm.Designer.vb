Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FieldLayoutForm
    Inherits System.Windows.Forms.Form

    'La méthode substituée de dispose du formulaire pour nettoyer 
    'la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents LayoutCombo As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Public WithEvents PrimaryButton As System.Windows.Forms.Button
    Public WithEvents SecondaryButton As System.Windows.Forms.Button
    Public WithEvents SecondOptionsList As System.Windows.Forms.ListBox
    Public WithEvents FirstOptionsList As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OptionsListBox As System.Windows.Forms.ListBox
    Friend WithEvents FieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldLengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Public WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents FourthButton As System.Windows.Forms.Button
    Public WithEvents ThirdButton As System.Windows.Forms.Button
    Public WithEvents SecondLayoutCombo As System.Windows.Forms.ComboBox
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
