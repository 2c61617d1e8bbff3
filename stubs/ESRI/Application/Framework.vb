' Stand-in for the host's ESRI.ArcGIS.Framework: the application object, its document and progress dialogs.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
    End Enum

    ''' <summary>A document the application holds.</summary>
    Public Interface IDocument
    End Interface

    ''' <summary>The running application: its document and its extensions.</summary>
    Public Interface IApplication
        ReadOnly Property Document As IDocument
        Function FindExtensionByCLSID(extensionCLSID As UID) As Object
    End Interface

    ''' <summary>The application object: holds its document and the extensions found by their UID value.</summary>
    Public Class AppRef
        Implements IApplication, ESRI.ArcGIS.ArcMapUI.IMxApplication

        Private _document As IDocument
        ''' <summary>Extensions by UID value (ProgID or GUID text, compared case-insensitively).</summary>
        Public ReadOnly Extensions As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>A new application with an empty map document and the editor extension.</summary>
        Public Sub New()
            Me.New(New ESRI.ArcGIS.ArcMapUI.MxDocument)
        End Sub

        Public Sub New(document As IDocument)
            _document = document
            Extensions("esriEditor.Editor") = New ESRI.ArcGIS.Editor.Editor
        End Sub

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return _document
            End Get
        End Property

        ''' <summary>The extension registered under the UID's value, or Nothing.</summary>
        Public Function FindExtensionByCLSID(extensionCLSID As UID) As Object Implements IApplication.FindExtensionByCLSID
            Dim ext As Object = Nothing
            If extensionCLSID IsNot Nothing AndAlso extensionCLSID.Value IsNot Nothing Then Extensions.TryGetValue(CStr(extensionCLSID.Value), ext)
            Return ext
        End Function
    End Class
    Public Class AppRefClass : Inherits AppRef
    End Class

    ''' <summary>A progress dialog: title, description, animation and whether it can be cancelled.</summary>
    Public Interface IProgressDialog2
        Property CancelEnabled As Boolean
        Property Title As String
        Property Description As String
        Property Animation As esriProgressAnimationTypes
        Function ShowDialog() As Boolean
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor
    End Interface

    ''' <summary>Progress dialog that holds what is set on it and the step progress; it draws no window.</summary>
    Public Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Title As String Implements IProgressDialog2.Title
        Public Property Description As String Implements IProgressDialog2.Description
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        ''' <summary>True between ShowDialog and HideDialog or Hide.</summary>
        Public Property Visible As Boolean
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position As Integer Implements IStepProgressor.Position
        Public Property Message As String Implements IStepProgressor.Message

        Public Function ShowDialog() As Boolean Implements IProgressDialog2.ShowDialog
            Visible = True
            Return True
        End Function
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            Visible = False
        End Sub
        ''' <summary>Moves the position by StepValue, kept within MinRange..MaxRange.</summary>
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Max(MinRange, Math.Min(MaxRange, Position + StepValue))
        End Sub
        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
        End Sub
    End Class

    ''' <summary>Creates a progress dialog and ties it to the cancel tracker as its progressor.</summary>
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        Public Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Dim dlg As New ProgressDialog
            If TypeOf trackCancel Is ESRI.ArcGIS.Display.CancelTracker Then CType(trackCancel, ESRI.ArcGIS.Display.CancelTracker).Progressor = dlg
            Return dlg
        End Function
    End Class
    Public Class ProgressDialogFactoryClass : Inherits ProgressDialogFactory
    End Class

End Namespace
