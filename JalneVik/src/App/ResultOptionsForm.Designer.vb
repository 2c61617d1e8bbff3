Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ResultOptionsForm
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
    Public WithEvents ResultShapeButton As System.Windows.Forms.Button
    Public WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Public WithEvents LayoutCombo As System.Windows.Forms.ComboBox
    Public WithEvents Step2Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Friend WithEvents OptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NewOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents SameOptionButton As System.Windows.Forms.RadioButton
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Friend WithEvents FieldsListBox As System.Windows.Forms.ListBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
