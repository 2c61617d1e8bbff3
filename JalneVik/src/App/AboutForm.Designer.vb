Option Strict Off
Option Explicit On
Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class AboutForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents LogoPicture As System.Windows.Forms.PictureBox
    Public WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
	Friend WithEvents LicensedLabel As System.Windows.Forms.Label
	Friend WithEvents RegisterInfoLabel As System.Windows.Forms.Label
	Friend WithEvents LicenseLabel As System.Windows.Forms.Label
    Friend WithEvents CompanyLabel As System.Windows.Forms.Label
    Friend WithEvents BuiltLabel As System.Windows.Forms.Label
    Friend WithEvents DetailsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents IconPicture As System.Windows.Forms.PictureBox
	Friend WithEvents InfoLabelFive As System.Windows.Forms.Label
    Friend WithEvents InfoLabelFour As System.Windows.Forms.Label
    Friend WithEvents ProductTitleLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseGroup As System.Windows.Forms.GroupBox
	Friend WithEvents ProductSuiteLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterLabel As System.Windows.Forms.Label
    Friend WithEvents PurchaseLabel As System.Windows.Forms.Label
    Friend WithEvents InfoLabelNine As System.Windows.Forms.Label
    Friend WithEvents InfoLabelEight As System.Windows.Forms.Label
    Friend WithEvents InfoLabelSeven As System.Windows.Forms.Label
    Friend WithEvents InfoLabelSix As System.Windows.Forms.Label
    Friend WithEvents WebLabel As System.Windows.Forms.Label
    Friend WithEvents SupportLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
#End Region
    ''' <summary>Creates and lays out the controls declared here (DesignerLayout).</summary>
    Private Sub InitializeComponent()
        DesignerLayout.Build(Me)
    End Sub
End Class
End Namespace
