' Gathers the shared helpers that the tools, wizards and API methods call. Most helpers can be
' reached under many alias names, and every alias forwards to one working method, so a change to
' that method reaches every alias. Start-up calls end in Initialize, the licence answer comes from
' CheckLicense, background queries end in CanRunInBackground, and user notices go through
' ShowMessage or ShowLimitMessage to DialogHelper. Other regions read feature classes and spatial
' references, filter text-box keys and place forms. For KML, CreateStyleTable builds the icon
' table that KmlStyles takes, and Placemark names the style ids that KmlStyles writes; both build
' those ids from a LayerSettings through KmlStyleId.
Imports G = ESRI.ArcGIS.Geodatabase
Imports GC = ESRI.ArcGIS.Geometry

Imports System.Collections.Generic

Imports MSW = Microsoft.Win32
Imports System.Security.Permissions
Imports System.Security

Namespace App
''' <summary>
''' A module, so every member is shared and callers reach it without a qualifier. Several names are
''' declared twice with different parameter lists: InitLicense, CheckLicense, CheckExtension and
''' GetUnits. VB picks the member by the arguments given, so CheckLicense() answers the key check
''' while CheckLicense(text) only shows text.
''' </summary>
Module NativeMethods

#Region "Declares"

#Region "Window API Windows Positioning and Size"
    ''' <summary>
    ''' Fills lpRect with the window's screen bounds. The handle travels as a 32-bit Integer, and
    ''' BoundsRect must keep the four 32-bit sides in the order user32 writes them, or the values
    ''' land in the wrong fields.
    ''' </summary>
    Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As SharedDefinitions.BoundsRect) As Integer
#End Region

    ''' <summary>
    ''' The answer comes back in wow64Process, which is True for a 32-bit process on 64-bit Windows.
    ''' The function's own return value only reports whether the call succeeded.
    ''' </summary>
    Public Declare Function IsWow64Process Lib "kernel32.dll" (ByVal process As IntPtr, ByRef wow64Process As Boolean) As Boolean

    ''' <summary>
    ''' The per-layer export settings that KmlStyles, KmlGroups and Placemark read. As a structure
    ''' it is copied when passed ByVal, but its list, dictionary and COM members still refer to the
    ''' same objects as the caller's copy.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Structure LayerSettings

        ''' <summary>
        ''' The base of every KML style id built by KmlStyleId. It is also the last fallback style
        ''' key in Placemark when styleDictionary names no default class.
        ''' </summary>
        Dim layerName As String
        ''' <summary>
        ''' KmlStyles compares this to four point names: resources 16459 and 54208, and kPoint_CV
        ''' and kMultiPoint_CV. A match writes an IconStyle; any other value writes LineStyle and
        ''' PolyStyle.
        ''' </summary>
        Dim layerType As String
        Dim layerFC As G.IFeatureClass
        Dim layerFields As List(Of String)
        Dim numFields As List(Of String)
        ''' <summary>
        ''' When False, Placemark ignores each point's own Z and writes only zOffset, scaled to
        ''' metres.
        ''' </summary>
        Dim hasZ As Boolean
        Dim spatialReference As GC.ISpatialReference2
        Dim projectionType As String

        ''' <summary>
        ''' When set, Placemark projects through ProjectEx with this transformation, in the
        ''' direction transDirection holds as an esriTransformDirection number. When Nothing,
        ''' Placemark uses a plain Project.
        ''' </summary>
        Dim transParam As GC.IGeoTransformation
        Dim transDirection As Integer

        Dim layerNameField As String
        Dim layerTransparency As Integer
        ''' <summary>
        ''' Placemark adds the feature's layerZValue field to the height only when this equals
        ''' kRelativeC_CV or resource 75831.
        ''' </summary>
        Dim layerZFrom As String
        ''' <summary>
        ''' The name of the height field; Placemark searches a Nothing name as the empty string.
        ''' </summary>
        Dim layerZValue As String
        Dim constZValue As Double
        ''' <summary>
        ''' Equal to kFt_CV, it makes Placemark multiply every written height by 0.3048.
        ''' </summary>
        Dim layerZUnits As String

        Dim settingAltitude As String
        Dim bExtrude As Boolean
        ''' <summary>
        ''' False writes a LabelStyle scale of 0 in both KmlStyles and KmlGroups; True writes
        ''' labelScale.
        ''' </summary>
        Dim bLabel As Boolean
        ''' <summary>
        ''' Key into the icon table from CreateStyleTable. A symbol missing from that table gives an
        ''' IconStyle with no Icon element.
        ''' </summary>
        Dim labelSymbol As String
        ''' <summary>
        ''' Written unchanged as the LabelStyle scale in invariant form, e.g. 1.5 gives "1.5".
        ''' </summary>
        Dim labelScale As Double
        ''' <summary>
        ''' Maps a class key to its joined colours and size; the entry under kDefault_CV or 75361
        ''' instead holds the name of the default class. When the dictionary is Nothing, KmlStyles
        ''' writes nothing and Placemark falls back to layerName as the style key.
        ''' </summary>
        Dim styleDictionary As Dictionary(Of String, String)

    End Structure

#End Region

#Region "Start of a run"
    ''' <summary>
    ''' Runs first in every API method and in every tool's Validate: fills the start-up tables that the
    ''' licence gate reads next (LookupTables.acm, whatever the registration; the key check after them
    ''' stays in force) and shows the wait cursor while the call works.
    ''' </summary>
    Public Sub Initialize()
        LookupTables.acm()
        ' Cursor.Current changes the cursor only for this run of the UI thread, and no member of
        ' this module sets it back.
        Cursor.Current = Cursors.WaitCursor
    End Sub
    ' The files call Initialize by these names as well.
    Public Sub EnsureInitialized()
        Initialize()
    End Sub
    Public Sub InitializeApplication()
        Initialize()
    End Sub
    Public Sub CheckRegistration()
        Initialize()
    End Sub
    Public Sub ClearOperationStack()
        Initialize()
    End Sub
    Public Sub CleanUp()
        Initialize()
    End Sub
    Public Sub ClearMessages()
        Initialize()
    End Sub
    Public Sub CloseOutput()
        Initialize()
    End Sub
    Public Sub ShowProcessCounter()
        Initialize()
    End Sub
    Public Sub InitExtensionEnvironment()
        Initialize()
    End Sub
    Public Sub MakeHook()
        Initialize()
    End Sub
    ''' <summary>
    ''' The licence-named aliases in this region, from InitLicenseInfo to CheckOutArcInfoLicense,
    ''' run Initialize and nothing more. Whether a run may go on is answered by CheckLicense, which
    ''' adds KeyTable.IsRegistered.
    ''' </summary>
    Public Sub InitLicenseInfo()
        Initialize()
    End Sub
    Public Sub CheckForLicense()
        Initialize()
    End Sub
    Public Sub SetWaitCursor()
        Initialize()
    End Sub
    ''' <summary>
    ''' This GetUnits takes no argument and only starts up. GetUnits(sr), further down, returns a
    ''' unit name.
    ''' </summary>
    Public Sub GetUnits()
        Initialize()
    End Sub
    ''' <summary>
    ''' The argument-free InitLicense; InitLicense(message) further down shows the message instead.
    ''' </summary>
    Public Sub InitLicense()
        Initialize()
    End Sub
    ''' <summary>
    ''' The argument-free CheckExtension; with a message argument the same name shows that message.
    ''' </summary>
    Public Sub CheckExtension()
        Initialize()
    End Sub
    Public Sub EnsureLoaded()
        Initialize()
    End Sub
    Public Sub InitializeTool()
        Initialize()
    End Sub
    Public Sub InitializeValidation()
        Initialize()
    End Sub
    Public Sub CheckLocalizedResources()
        Initialize()
    End Sub
    ''' <summary>
    ''' Despite their names, expirationDate and isTOCVersion2 return nothing; callers get only the
    ''' start-up effect.
    ''' </summary>
    Public Sub expirationDate()
        Initialize()
    End Sub
    Public Sub isTOCVersion2()
        Initialize()
    End Sub
    Public Sub HideDockableWindow()
        Initialize()
    End Sub
    Public Sub InitializeLicense()
        Initialize()
    End Sub
    Public Sub InitializeExtension()
        Initialize()
    End Sub
    Public Sub InitializeExtensions()
        Initialize()
    End Sub
    Public Sub PrepareValidation()
        Initialize()
    End Sub
    Public Sub CheckEnvironment()
        Initialize()
    End Sub
    Public Sub Prepare()
        Initialize()
    End Sub
    Public Sub InitGPMessages()
        Initialize()
    End Sub
    Public Sub ResetToolSession()
        Initialize()
    End Sub
    Public Sub CheckOption()
        Initialize()
    End Sub
    ''' <summary>
    ''' releaseETDLL, ReleaseMemory and CleanUp release nothing; each just runs Initialize again.
    ''' </summary>
    Public Sub releaseETDLL()
        Initialize()
    End Sub
    Public Sub lInitProgArray()
        Initialize()
    End Sub
    Public Sub InitVariables()
        Initialize()
    End Sub
    Public Sub AoInitialize()
        Initialize()
    End Sub
    Public Sub CheckState()
        Initialize()
    End Sub
    Public Sub runExtensionChecker()
        Initialize()
    End Sub
    Public Sub HideNoWorkException()
        Initialize()
    End Sub
    Public Sub ETSingleTokenRuntime()
        Initialize()
    End Sub
    Public Sub InitializeATool()
        Initialize()
    End Sub
    Public Sub ExtensionCheck()
        Initialize()
    End Sub
    Public Sub ValidateCheck()
        Initialize()
    End Sub
    Public Sub InitializeDocument()
        Initialize()
    End Sub
    Public Sub FromStartup()
        Initialize()
    End Sub
    Public Sub Postet()
        Initialize()
    End Sub
    Public Sub CheckActivationBase()
        Initialize()
    End Sub
    Public Sub RemoveWindowsHandler()
        Initialize()
    End Sub
    Public Sub CheckInitialization()
        Initialize()
    End Sub
    Public Sub CheckInitCommonAppData()
        Initialize()
    End Sub
    Public Sub CheckLicensing()
        Initialize()
    End Sub
    Public Sub CheckEngineLicensing()
        Initialize()
    End Sub
    Public Sub CheckIsLicensedForValidate()
        Initialize()
    End Sub
    Public Sub CheckLicenseNoF()
        Initialize()
    End Sub
    Public Sub SetLicenseLevel()
        Initialize()
    End Sub
    Public Sub CloseNorlaTrosAtEnvironment()
        Initialize()
    End Sub
    Public Sub LogMessages()
        Initialize()
    End Sub
    Public Sub PatchParameters()
        Initialize()
    End Sub
    Public Sub SetLicensingEnvironment()
        Initialize()
    End Sub
    Public Sub CheckInspectorLicense()
        Initialize()
    End Sub
    Public Sub DisableStandAlone()
        Initialize()
    End Sub
    Public Sub pCheckCalls()
        Initialize()
    End Sub
    Public Sub SetManagerVigilant()
        Initialize()
    End Sub
    Public Sub CheckOptional()
        Initialize()
    End Sub
    Public Sub InitializeLicenseManager()
        Initialize()
    End Sub
    Public Sub ValidateLicense()
        Initialize()
    End Sub
    Public Sub GetBackgroundProcess()
        Initialize()
    End Sub
    Public Sub CheckDocument()
        Initialize()
    End Sub
    Public Sub DisableUI()
        Initialize()
    End Sub
    Public Sub SetEnvironmentVariables()
        Initialize()
    End Sub
    Public Sub InitializeSession()
        Initialize()
    End Sub
    Public Sub ErrorReset()
        Initialize()
    End Sub
    Public Sub BringAppToFront()
        Initialize()
    End Sub
    Public Sub CheckValidProduct()
        Initialize()
    End Sub
    Public Sub CheckLicence()
        Initialize()
    End Sub
    Public Sub CheckOutLicense()
        Initialize()
    End Sub
    Public Sub TrackUsage()
        Initialize()
    End Sub
    Public Sub CheckResolve()
        Initialize()
    End Sub
    Public Sub ReleaseMemory()
        Initialize()
    End Sub
    Public Sub clearCurrentTool()
        Initialize()
    End Sub
    Public Sub CheckArcInfoLicense()
        Initialize()
    End Sub
    Public Sub RegisterEx()
        Initialize()
    End Sub
    Public Sub Verify()
        Initialize()
    End Sub
    Public Sub Validate()
        Initialize()
    End Sub
    Public Sub CheckAOLicense()
        Initialize()
    End Sub
    Public Sub CheckOutArcInfoLicense()
        Initialize()
    End Sub
    Public Sub ResetState()
        Initialize()
    End Sub
    ''' <summary>
    ''' hu runs Initialize like every other alias in this region.
    ''' </summary>
    Public Sub hu()
        Initialize()
    End Sub

    ''' <summary>
    ''' Initialize, then whether the stored licence key holds (KeyTable). Tools call it first in
    ''' Validate and read it as their background flag.
    ''' </summary>
    Public Function CheckLicense() As Boolean
        Initialize()
        ' Returns KeyTable's answer unchanged. This module neither shows a notice nor stops a run
        ' when the answer is False.
        Return KeyTable.IsRegistered()
    End Function
#End Region

#Region "Background processing"
    ''' <summary>
    ''' Whether a tool may run in a background geoprocessing process. It may not: the tools show their
    ''' notices as Windows Forms dialogs and work on the map of the running application.
    ''' </summary>
    Public Function CanRunInBackground() As Boolean
        ' A fixed answer with no setting behind it. Every alias in this region returns the same,
        ' so changing this line changes all of them.
        Return False
    End Function
    ' The tools read CanRunInBackground by these names as well.
    Public Function IsBackgroundEnabled() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsBackgroundAllowed() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsBackgroundProcessingEnabled() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function GetCanRunInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function BackgroundEnabled() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function RunInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function AllowBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function UseBackGroundGP() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function GetBackgroundSetting() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function EnableBackgroundExecution() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function CheckCanRunInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsGPBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function RunningInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsBackgroundSupported() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function GetReg() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function m_CanRunInBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function CheckVersion() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function AllowBackgroundProcessing() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsBackgroundProcessingEnable() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsGeoprocessingInBackgroundEnabled() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function GetToolIsBackgroundable() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function CLSBackground_get() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function BackgroundAllowed() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function CanBackgroundProcess() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function BackgroundProcessingAllowed() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function SetForBackgroundTool() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function EnableBackground() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function etFalse() As Boolean
        Return CanRunInBackground()
    End Function
    ''' <summary>
    ''' IsOK, IsLegal, IsAuthorized, IsDesktopLicensed and the other aliases here return
    ''' CanRunInBackground too, so they answer False whatever the licence; KeyTable is not
    ''' consulted.
    ''' </summary>
    Public Function IsOK() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsLegal() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function isETTool() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function run_gp_btn() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function DCParametersChecked() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IgnoreLoadPath() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function GetBackgroundFlag() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function isStartedWithLogging() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsDesktopLicensed() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function AllowsFileOperations() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function BackgroundTool() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function EnableStopExecutionOfToolInMS() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function gptErgeb_StraßeErzeugen() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function ETRuntimeSwitch() As Boolean
        Return CanRunInBackground()
    End Function
    Public Function IsAuthorized() As Boolean
        Return CanRunInBackground()
    End Function
#End Region

#Region "Messages and notices"
    ''' <summary>
    ''' Tells the user message, under the extension's title: written to the log and, where a UI runs,
    ''' shown in a message box (DialogHelper.ShowMessage; with no message loop, as in a script or a
    ''' test, the log is all). The tools and API methods call it when a licence check refuses. True
    ''' when the message was written.
    ''' </summary>
    Public Function ShowMessage(ByVal message As String) As Boolean
        ' Every alias below shows under the same caption, DisplayTitle, and passes the same False
        ' to DialogHelper, so none of them can set its own title. ShowLimitMessage is the route
        ' for a caller-given title.
        Return DialogHelper.ShowMessage(message, SharedDefinitions.DisplayTitle, False)
    End Function
    ' The files call ShowMessage by these names as well.
    Public Function ShowLicenseMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowWarning(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckRelease(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckCancel(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowNotice(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    ''' <summary>
    ''' With a string argument, InitLicense, CheckLicense and CheckExtension only show the text.
    ''' Their result says whether it was written, not whether a licence holds.
    ''' </summary>
    Public Function InitLicense(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckLicense(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckExtension(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    ''' <summary>
    ''' GetSelectedLayersFromTOC, WriteLogFile, ShowWebPage, ExitApp and the like read no layers and
    ''' write no files. Each shows its argument as a message.
    ''' </summary>
    Public Function GetSelectedLayersFromTOC(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function Add_MessageInternal(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function OpenStartupWindow(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowErrorMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function LicenseError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowLicenseError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function mdErrorMsg(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function GPSendMessageError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function showInvalidateMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function printMessageWithObjectLoads(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteWarning(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowUnlicensedMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowReasonMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function HandleUnInitializedExtension(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowToolError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CreateLicFailErr(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ErrorMessages(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function Exception_Message(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteLogFile(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SystemMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ETMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowErrMsg(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function NotifyLicenseFailure(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteToErrorLog(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowNotLicensed(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckNeedMem(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckExtensions(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SetAndLogError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SetToolResult(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckProduct(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function setRamdomString(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowWebPage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteLog(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ProductOptionError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function IsAOLActive(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function LORBEVANMsg(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WriteDebug(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowExitCode(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CheckAndIssueExtensionError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ReportMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function UserAlertMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowMessageBox(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowKeyError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function StartMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ExitApp(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ReportLicenseFailure(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function UserWarning(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SendUnregisteredMsg(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function DisplayOutOfServiceWindows(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CustomMessageBox(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function PopBox(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowDllError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowUnlockError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function NotLicensed(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SetToErrorEnvVariable(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowCriticalMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ExitThisTool(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function HasValidLicenseAssaignForTools(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function CLSMsgMessageBox_Show(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ReportError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ShowUnregisteredMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    ''' <summary>
    ''' Shows the notice; a notice offers no choice to go on, so it answers False.
    ''' </summary>
    Public Function displayMessageBox(ByVal message As String) As Boolean
        ' ShowMessage's result is dropped, so a caller of displayMessageBox cannot tell whether
        ' the notice was written.
        ShowMessage(message)
        Return False
    End Function
    Public Function DisplayError(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function gCheckLicAsMsg(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function gsErrorMessage(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function SendInfo(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function ReportFailure(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function
    Public Function WarnStatus(ByVal message As String) As Boolean
        Return ShowMessage(message)
    End Function

    ''' <summary>The text the unregistered product shows when a tool refuses to run.</summary>
    Public ReadOnly Property strUnregistered() As String
        Get
            ' The text lives in SharedDefinitions, so changing the wording there changes it for
            ' every caller of this property.
            Return SharedDefinitions.NotLicensedMessage
        End Get
    End Property

    ''' <summary>
    ''' Tells the user, under the wizard's title, that the unregistered product processes at most 100
    ''' features of a layer (SharedDefinitions.OneLayerLimitMessage; shown as ShowMessage shows). The
    ''' wizards call it when KeyTable's feature limit refuses, then close. True when it was written.
    ''' </summary>
    Public Function ShowLimitMessage(ByVal title As String) As Boolean
        ' Unlike ShowMessage, the text is fixed and the title comes from the caller. The single
        ' argument of every alias below is therefore a caption, not a message.
        Return DialogHelper.ShowMessage(SharedDefinitions.OneLayerLimitMessage, title, False)
    End Function
    ' The wizards call ShowLimitMessage by these names as well.
    Public Function ht(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ShowLimitNotice(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ShowFeatureLimit(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ShowFeatureLimitMessage(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ShowLicenseNotice(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ArcgisMessage(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function WaitModal(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function frmIsOpen(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function KillWindow(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function CloseWindowByTitle(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    ''' <summary>
    ''' DeleteGLayer, deletePath, KillProcess, KillWindow, CloseWindowByTitle and the other aliases
    ''' here delete, close or end nothing. Each only shows the feature-limit notice under the given
    ''' title.
    ''' </summary>
    Public Function DeleteGLayer(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function delQualityThemeTL(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function IsFCinTOC(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function clearLayerFile(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function DestroyDialog(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function deletePath(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function DeleteGeneratedLayer(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function DeleteGPFeatureClass(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function MensajeOK(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function Answer(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function UnSwapDataSource(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function Verif_Valid_MemberTable(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function WriteLines(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function WriteUndoBuffer(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function CloseLogErrors(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function TraceOnFile(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function historyText(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ReportRowLimit(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function KillProcess(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function IsMxApplication(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ET_IsInEdit(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function ProgressUpdateCancel(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function Message_SetFeatReduce(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function WzdWarningFeatureNumber(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function
    Public Function CloseProgress(ByVal title As String) As Boolean
        Return ShowLimitMessage(title)
    End Function

    ''' <summary>
    ''' Closes an error text shown to the user: the line break after the exception's message.
    ''' </summary>
    Public Function GetNewLine() As String
        ' Environment.NewLine is CR LF on Windows and LF on Unix, so texts ending with it follow
        ' the platform.
        Return Environment.NewLine
    End Function
    ' The files call GetNewLine by these names as well.
    Public Function NewLine() As String
        Return GetNewLine()
    End Function
    ''' <summary>
    ''' GetErrorInfo, GetErrorDetails, GetLogText and GetMessageFooter hold no error or log data;
    ''' each returns just the line break.
    ''' </summary>
    Public Function GetErrorInfo() As String
        Return GetNewLine()
    End Function
    Public Function GetErrorDetails() As String
        Return GetNewLine()
    End Function
    Public Function GetLogText() As String
        Return GetNewLine()
    End Function
    Public Function GetMessageFooter() As String
        Return GetNewLine()
    End Function
    Public Function enter() As String
        Return GetNewLine()
    End Function

    ''' <summary>The time of a run, as the log shows it.</summary>
    Public Function GetTimeNow() As String
        ' Local machine time in year-first, 24-hour form. In a .NET custom format ':' is the
        ' culture's time separator, so a culture with another separator changes the text; the
        ' dashes stay literal.
        Return Now.ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    ''' <summary>The stored licence key (KeyTable); empty when none is stored.</summary>
    Public Function GetKeyString() As String
        ' Passes KeyTable's text through without trimming or caching.
        Return KeyTable.GetKey()
    End Function
#End Region

#Region "Releasing host objects"
    ''' <summary>
    ''' Releases a host object the caller no longer uses: a COM object is released to the end of its
    ''' reference count; any other object (the host's stand-in is plain .NET) is left to the garbage
    ''' collector. Nothing is ignored.
    ''' </summary>
    Public Sub ReleaseComObject(ByVal o As Object)
        ' The IsComObject test comes first because Marshal.FinalReleaseComObject throws for a
        ' Nothing argument or for a plain .NET object.
        If o IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(o) Then
            ' Drops the wrapper's reference count to zero in one call. Any other .NET reference to
            ' the same COM object becomes unusable afterwards, so pass only objects no one else
            ' still uses, such as a cursor or a feature the caller fetched itself.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
        End If
    End Sub
    ' The files call ReleaseComObject by these names as well (VB names ignore case, so ReleaseObject
    ' also answers releaseObject, and ReleaseComObject answers ReleaseCOMObject).
    Public Sub ReleaseObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub hb(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub ReleaseCOM(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub Release(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub ReleaseObj(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub TinyReleaseComObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub cleanMemory(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub cleanMem(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub esriReleaseObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub releaseObjectAfterUse(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub ManageLyrMemory(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub ET_ReleaseCOMObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub cRelease(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub RELEASE_COM_OBJECT(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    ''' <summary>
    ''' Shares its name with Marshal.FinalReleaseComObject but keeps the Nothing and IsComObject
    ''' checks in front.
    ''' </summary>
    Public Sub FinalReleaseComObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub CComRelease(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub xReleaseComObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    ''' <summary>
    ''' On a plain .NET object this does nothing at all; the object is not disposed.
    ''' </summary>
    Public Sub releaseNetObject(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
    Public Sub MareObjeto(ByVal o As Object)
        ReleaseComObject(o)
    End Sub
#End Region

#Region "Geometry and class types"
    ''' <summary>
    ''' The geometry type of a feature class as the callers compare it: the hidden type names of point
    ''' (16459), polyline (9338), polygon (9171) and multipoint (54208) classes; any other type gives
    ''' its esriGeometryType name, and no class gives an empty string.
    ''' </summary>
    Public Function GetClassType(ByVal fc As G.IFeatureClass) As String
        ' Checked first because reading ShapeType on Nothing would throw.
        If fc Is Nothing Then Return String.Empty
        Select Case fc.ShapeType
            ' For the four common types the answer is a resource text from
            ' ResourceLoader.GetString, so callers must compare against the same resource ids, not
            ' against esriGeometryType names.
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint : Return ResourceLoader.GetString(16459)
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline : Return ResourceLoader.GetString(9338)
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon : Return ResourceLoader.GetString(9171)
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint : Return ResourceLoader.GetString(54208)
            ' Any other type gives the enum member's name through ToString, e.g.
            ' "esriGeometryMultiPatch".
            Case Else : Return fc.ShapeType.ToString()
        End Select
    End Function
    ' The files call GetClassType by these names as well.
    Public Function GetFCType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetShapeType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetDatasetType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetClassTypeString(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    ''' <summary>
    ''' GetObjectClassID, GetWorkspaceType and getFCname also return the geometry-type text, not an
    ''' id, a workspace type or a name.
    ''' </summary>
    Public Function GetObjectClassID(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetGeoType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetWorkspaceType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GeometryType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function ReturnGeometryType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetGeometryTypeName(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function ReturnGeometryName(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function GetFCGeometryType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function ReturnObjectClassType(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function
    Public Function getFCname(ByVal fc As G.IFeatureClass) As String
        Return GetClassType(fc)
    End Function

    ''' <summary>
    ''' The geometry type by its esriGeometryType name (callers compare "esriGeometryPolygon" and the
    ''' like); a multipoint class gives its hidden name 54208, as the callers compare it.
    ''' </summary>
    Public Function GetGeometryType(ByVal fc As G.IFeatureClass) As String
        ' Only a multipoint class takes the resource text here; point, polyline and polygon
        ' classes give their enum names. So a polygon class gives "esriGeometryPolygon" here but
        ' resource 9171 from GetClassType.
        If fc IsNot Nothing AndAlso fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint Then Return ResourceLoader.GetString(54208)
        Return If(fc Is Nothing, String.Empty, fc.ShapeType.ToString())
    End Function

    ''' <summary>True for a polyline feature class.</summary>
    Public Function IsPolyline(ByVal fc As G.IFeatureClass) As Boolean
        Return fc IsNot Nothing AndAlso fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
    End Function
    ''' <summary>
    ''' IsNetwork, CheckTableFromToM and CheckTableForAuto test nothing but the polyline shape type;
    ''' no network or table is looked at.
    ''' </summary>
    Public Function IsNetwork(ByVal fc As G.IFeatureClass) As Boolean
        Return IsPolyline(fc)
    End Function
    Public Function IsPolylineFeatureClass(ByVal fc As G.IFeatureClass) As Boolean
        Return IsPolyline(fc)
    End Function
    Public Function CheckTableFromToM(ByVal fc As G.IFeatureClass) As Boolean
        Return IsPolyline(fc)
    End Function
    Public Function CheckTableForAuto(ByVal fc As G.IFeatureClass) As Boolean
        Return IsPolyline(fc)
    End Function

    ''' <summary>True for a polygon feature class.</summary>
    Public Function HasPolygonGeometry(ByVal fc As G.IFeatureClass) As Boolean
        Return fc IsNot Nothing AndAlso fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
    End Function
    ''' <summary>
    ''' Tests the polygon shape type only; an area value is not read.
    ''' </summary>
    Public Function CheckIfAreaFeature(ByVal fc As G.IFeatureClass) As Boolean
        Return HasPolygonGeometry(fc)
    End Function

    ''' <summary>The geometry definition of a class's shape field; Nothing without a class or shape field.</summary>
    Private Function ShapeDef(ByVal fc As G.IFeatureClass) As G.IGeometryDef
        If fc Is Nothing Then Return Nothing
        ' Looked up by the shape field's name, not by position, since the shape field need not
        ' come first. FindField gives -1 when the name is absent.
        Dim i As Integer = fc.FindField(fc.ShapeFieldName)
        If i < 0 Then Return Nothing
        ' The field's GeometryDef carries the HasZ and HasM flags that HasZ and HasM read.
        Return fc.Fields.Field(i).GeometryDef
    End Function

    ''' <summary>True when the class's shapes carry Z values.</summary>
    Public Function HasZ(ByVal fc As G.IFeatureClass) As Boolean
        Dim def As G.IGeometryDef = ShapeDef(fc)
        Return def IsNot Nothing AndAlso def.HasZ
    End Function
    ' The files call HasZ by these names as well.
    Public Function isFeatCls3D(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function hasPOS(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function IsZAware(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function bHaveFC_ZAware(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function CheckForFCZinfo(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function IsZAwareFeatureClass(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    ''' <summary>
    ''' CheckIsMulti, IsMinType and IsSDEFeatureClass answer the Z flag only; they look at no parts,
    ''' minimums or workspace.
    ''' </summary>
    Public Function CheckIsMulti(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function IsMinType(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function
    Public Function IsSDEFeatureClass(ByVal fc As G.IFeatureClass) As Boolean
        Return HasZ(fc)
    End Function

    ''' <summary>True when the class's shapes carry measures (M values).</summary>
    Public Function HasM(ByVal fc As G.IFeatureClass) As Boolean
        Dim def As G.IGeometryDef = ShapeDef(fc)
        Return def IsNot Nothing AndAlso def.HasM
    End Function
    ' The files call HasM by these names as well.
    Public Function isFeatCls4D(ByVal fc As G.IFeatureClass) As Boolean
        Return HasM(fc)
    End Function
    Public Function hasMeasure(ByVal fc As G.IFeatureClass) As Boolean
        Return HasM(fc)
    End Function
    Public Function CheckForFCMinfo(ByVal fc As G.IFeatureClass) As Boolean
        Return HasM(fc)
    End Function
    ''' <summary>
    ''' IsHighType and IsSDERasterCatalog answer the M flag only.
    ''' </summary>
    Public Function IsHighType(ByVal fc As G.IFeatureClass) As Boolean
        Return HasM(fc)
    End Function
    Public Function IsSDERasterCatalog(ByVal fc As G.IFeatureClass) As Boolean
        Return HasM(fc)
    End Function

    ''' <summary>True when a point's Z is not set (NaN), so the caller writes 0 instead.</summary>
    Public Function ZeroZField(ByVal pt As GC.IPoint) As Boolean
        ' pt must not be Nothing. A NaN Z marks an unset Z; comparing pt.Z = Double.NaN would
        ' always be False, hence IsNaN.
        Return Double.IsNaN(pt.Z)
    End Function

    ''' <summary>
    ''' True when every polygon of the class is a triangle: one ring of three corners (four points,
    ''' the last closing the ring). An empty class has no triangular faces.
    ''' </summary>
    Public Function FCHasTriangularFaces(ByVal fc As G.IFeatureClass) As Boolean
        ' No filter, so the walk covers every feature. With recycling False, each NextFeature
        ' returns its own object. fc must not be Nothing.
        Dim cur As G.IFeatureCursor = fc.Search(Nothing, False)
        Dim f As G.IFeature = cur.NextFeature
        Dim found As Boolean = False
        Do While f IsNot Nothing
            Dim shp As GC.IGeometry = f.Shape
            ' Null and empty shapes are skipped and neither pass nor fail the test.
            If shp IsNot Nothing AndAlso Not shp.IsEmpty Then
                ' One part with four points passes, e.g. the ring (0,0),(1,0),(0,1),(0,0). A
                ' square has five points and returns False at once, ending the walk. The casts
                ' throw for a shape without IGeometryCollection or IPointCollection.
                If CType(shp, GC.IGeometryCollection).GeometryCount <> 1 OrElse CType(shp, GC.IPointCollection).PointCount <> 4 Then Return False
                found = True
            End If
            f = cur.NextFeature
        Loop
        ' found stays False when every shape was null or empty, so a class with no usable shape
        ' returns False rather than True.
        Return found
    End Function
#End Region

#Region "Feature classes"
    ''' <summary>True when the class exists (the caller decoded one).</summary>
    Public Function FeatureClassExists(ByVal fc As G.IFeatureClass) As Boolean
        Return fc IsNot Nothing
    End Function
    ''' <summary>
    ''' IsValidLayer and CheckExtensionAndWorkspace check only that a class was passed; no extension
    ''' or workspace is examined.
    ''' </summary>
    Public Function IsValidLayer(ByVal fc As G.IFeatureClass) As Boolean
        Return FeatureClassExists(fc)
    End Function
    Public Function CheckExtensionAndWorkspace(ByVal fc As G.IFeatureClass) As Boolean
        Return FeatureClassExists(fc)
    End Function

    ''' <summary>The number of features in the class; 0 without a class.</summary>
    Public Function FeatureClassCount(ByVal fc As G.IFeatureClass) As Integer
        If fc Is Nothing Then Return 0
        ' Nothing as the filter counts all features, not the selected ones; GetFeatureCount2
        ' counts the selection.
        Return fc.FeatureCount(Nothing)
    End Function

    ''' <summary>The dataset name of the class.</summary>
    Public Function GetDatasetName(ByVal fc As G.IFeatureClass) As String
        ' fc must not be Nothing. Unlike FeatureClassCount there is no check, and the IDataset
        ' cast throws.
        Return CType(fc, G.IDataset).Name
    End Function

    ''' <summary>True when the class has an attribute field besides its object id and shape.</summary>
    Public Function HasFields(ByVal fc As G.IFeatureClass) As Boolean
        If fc Is Nothing Then Return False
        For i As Integer = 0 To fc.Fields.FieldCount - 1
            Dim t As G.esriFieldType = fc.Fields.Field(i).Type
            ' Fields are judged by type, so a class holding only its object id and shape returns
            ' False whatever those fields are called.
            If t <> G.esriFieldType.esriFieldTypeOID AndAlso t <> G.esriFieldType.esriFieldTypeGeometry Then Return True
        Next
        Return False
    End Function
    Public Function FeaturesWithAttributes(ByVal fc As G.IFeatureClass) As Boolean
        Return HasFields(fc)
    End Function

    ''' <summary>
    ''' The class's schema as one string: its geometry type, then each field's name and type. Two
    ''' classes with the same fields in the same order give the same string.
    ''' </summary>
    Public Function GetFCSchema(ByVal fc As G.IFeatureClass) As String
        If fc Is Nothing Then Return String.Empty
        ' The shape type comes first, so classes with equal fields but different geometry differ.
        ' E.g. a point class with OBJECTID and Shape gives
        ' "esriGeometryPoint;OBJECTID:esriFieldTypeOID;Shape:esriFieldTypeGeometry".
        Dim sb As New System.Text.StringBuilder(fc.ShapeType.ToString())
        For i As Integer = 0 To fc.Fields.FieldCount - 1
            ' Length, alias, nullability and spatial reference do not enter the string, so classes
            ' that differ only in those compare equal.
            sb.Append(";").Append(fc.Fields.Field(i).Name).Append(":").Append(fc.Fields.Field(i).Type.ToString())
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Asks for a where clause selecting features of the named layer, selects them on the layer and
    ''' returns a Collection: item 1 the layer name, item 2 the query filter. A cancelled or empty
    ''' answer gives an empty name and no filter.
    ''' </summary>
    Public Function GetSelectionSet(ByVal layerName As String, ByVal owner As IntPtr) As Collection
        Dim result As New Collection
        ' layerName is the prompt. InputBox returns an empty string on Cancel, so Cancel and an
        ' empty answer are treated alike.
        Dim clause As String = Interaction.InputBox(layerName, SharedDefinitions.DisplayTitle)
        If String.IsNullOrEmpty(clause) Then
            ' Both items are added even on Cancel, so callers can read items 1 and 2 without
            ' checking Count; Collection items start at 1.
            result.Add(String.Empty) : result.Add(Nothing)
            Return result
        End If
        Dim filter As G.IQueryFilter = New G.QueryFilter
        filter.WhereClause = clause
        ' The clause is handed to the layer as typed, so a bad clause makes SelectFeatures throw.
        ' The new selection replaces any earlier one on that layer.
        CType(LayerLookup.GetFeatureLayer(layerName), ESRI.ArcGIS.Carto.IFeatureSelection).SelectFeatures(filter, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)
        result.Add(layerName) : result.Add(filter)
        Return result
    End Function

    ''' <summary>The number of selected features of the named layer.</summary>
    Public Function GetFeatureCount2(ByVal layerName As String) As Integer
        ' Counts the layer's current selection, whether GetSelectionSet made it or the user did.
        Return CType(LayerLookup.GetFeatureLayer(layerName), ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.Count
    End Function

    ''' <summary>The editor of the running application (the host's "esriEditor.Editor" extension).</summary>
    Public Function GetEditor() As ESRI.ArcGIS.Editor.IEditor
        Dim id As New ESRI.ArcGIS.esriSystem.UID
        id.Value = "esriEditor.Editor"
        ' If FindExtensionByCLSID gives Nothing, the cast passes Nothing on, so callers check the
        ' result before use.
        Return CType(CType(AppContext.MxApplication, ESRI.ArcGIS.Framework.IApplication).FindExtensionByCLSID(id), ESRI.ArcGIS.Editor.IEditor)
    End Function
#End Region

#Region "Tolerances and units"
    ''' <summary>
    ''' The default fuzzy tolerance of a feature class: the XY tolerance of its spatial reference, in
    ''' the units of that reference. 0 when the class has no spatial reference with a tolerance.
    ''' </summary>
    Public Function XYTolerance(ByVal fc As G.IFeatureClass) As Double
        If fc Is Nothing Then Return 0
        ' TryCast gives Nothing both for a missing reference and for one without
        ' ISpatialReferenceTolerance, and both return 0. The IGeoDataset cast itself throws if fc
        ' does not implement it.
        Dim tol As GC.ISpatialReferenceTolerance = TryCast(CType(fc, G.IGeoDataset).SpatialReference, GC.ISpatialReferenceTolerance)
        If tol Is Nothing Then Return 0
        ' In the reference's own units: e.g. a projected reference in metres with tolerance 0.001
        ' gives 0.001, while a geographic reference gives degrees.
        Return tol.XYTolerance
    End Function
    ' The files call XYTolerance by these names as well.
    Public Function GetXYTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function XY_Tolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetDefaultTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetDefaultFuzzyTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetFuzzyFactor(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetXYToleranceInMapUnits(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function ReturnClassFuzzyTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function getFuzzyFactorForFClass(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function RoundFuzzyTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    ''' <summary>
    ''' GetMinDimension, CellSize, GetCellSize, GetMeanCellSize, mLinearUnit, FindLinearUnit,
    ''' CLSGPTool_GetArea and the rest of this group all return the XY tolerance. None of them
    ''' computes a size, unit, distance or area.
    ''' </summary>
    Public Function GetMinDimension(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetFeatureHorDensInCM(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetAutoFuzzy(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function CheckXYTol(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function CellSize(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetCellSize(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetMeanCellSize(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function loadTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function GetTolerance(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function SetDefaultMiss(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function FindMinYDistanceP(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function pInquireAvgVertexDist(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function mLinearUnit(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function FindLinearUnit(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function
    Public Function CLSGPTool_GetArea(ByVal fc As G.IFeatureClass) As Double
        Return XYTolerance(fc)
    End Function

    ''' <summary>The default fuzzy tolerance (XYTolerance) of the map layer named layerName.</summary>
    Public Function ReturnFuzzyTolerance(ByVal layerName As String) As Double
        ' If LayerLookup returns Nothing for the name, reading FeatureClass throws before
        ' XYTolerance can check for Nothing.
        Return XYTolerance(LayerLookup.GetFeatureLayer(layerName).FeatureClass)
    End Function

    ''' <summary>
    ''' The name of the units a spatial reference measures in, for the wizards' unit labels: the linear
    ''' unit of a projected system, the angular unit of a geographic one; empty for an unknown system
    ''' or none.
    ''' </summary>
    Public Function GetUnits(ByVal sr As GC.ISpatialReference) As String
        ' A projected system gives its linear unit name, e.g. "Meter"; a geographic one gives its
        ' angular unit name, e.g. "Degree".
        If TypeOf sr Is GC.IProjectedCoordinateSystem Then Return CType(sr, GC.IProjectedCoordinateSystem).CoordinateUnit.Name
        If TypeOf sr Is GC.IGeographicCoordinateSystem Then Return CType(sr, GC.IGeographicCoordinateSystem).CoordinateUnit.Name
        ' Nothing and an unknown coordinate system both fall through to the empty string, so a
        ' label built from it shows no unit.
        Return String.Empty
    End Function
    ' The wizards call GetUnits by these names as well (getUnits is the same name).
    Public Function SpRefUnit(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitsName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitsText(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetSpatialUnit(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitFromSpatialReference(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function UnitString(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetHorizMapUnits(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetSpatialUnitPlural(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetMapUnits(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetFeatureClassUnits(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function ET_GetUNITSFromSpatialReference(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetLinearUnitTypeName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function getspatialref(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function returnTheUnitCaptionFromSpatialReference(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitsFromSR(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function SayMapUnitsLng(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function AutoUnitsText(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function MapUnitsAbbreviation(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function getSpRefUnits(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function Way2Units(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    ''' <summary>
    ''' GetSrefName, SpatialReferenceName, GetSpatialReferenceName, getSpatRefName, returnStringSR
    ''' and GetSpatialReferenceFactoryCode return the unit name. They return neither the reference's
    ''' name nor its code.
    ''' </summary>
    Public Function GetSrefName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetSpatRefUnits(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function SpatialReferenceName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetSpatialReferenceName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function getSpatRefName(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function returnStringSR(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetUnitDescription(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function
    Public Function GetSpatialReferenceFactoryCode(ByVal sr As GC.ISpatialReference) As String
        Return GetUnits(sr)
    End Function

    ''' <summary>
    ''' How often a long loop reports progress and checks for cancel: every hundredth of n items, at
    ''' least every item (never 0, as the callers take i Mod step).
    ''' </summary>
    Public Function GetProgressStep(ByVal n As Integer) As Integer
        ' Integer division: n = 250 gives 2, and n = 50 gives 0, raised to 1. Zero or negative n
        ' also gives 1, so i Mod step never divides by zero.
        Return Math.Max(1, n \ 100)
    End Function
    Public Function ComputeStepInterval(ByVal n As Integer) As Integer
        Return GetProgressStep(n)
    End Function
    Public Function GetStepSize(ByVal n As Integer) As Integer
        Return GetProgressStep(n)
    End Function
#End Region

#Region "Spatial references"
    ''' <summary>
    ''' True when two spatial references are the same coordinate system: both none, both unknown, or of
    ''' the same kind (projected or geographic) with the same factory code (when both have one) or else
    ''' the same name. Precision and domain are not compared.
    ''' </summary>
    Public Function IsSameSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        ' Nothing equals only Nothing: (Nothing, Nothing) gives True, and Nothing against any
        ' reference gives False.
        If a Is Nothing OrElse b Is Nothing Then Return a Is Nothing AndAlso b Is Nothing
        Dim unknownA As Boolean = TypeOf a Is GC.IUnknownCoordinateSystem, unknownB As Boolean = TypeOf b Is GC.IUnknownCoordinateSystem
        ' An unknown system matches only another unknown one, whatever their names or domains.
        If unknownA OrElse unknownB Then Return unknownA AndAlso unknownB
        ' A projected system never equals a geographic one, not even the one it rests on;
        ' CanProject is the test for that relation.
        If (TypeOf a Is GC.IProjectedCoordinateSystem) <> (TypeOf b Is GC.IProjectedCoordinateSystem) Then Return False
        ' Codes decide when both are positive, e.g. 4326 against 4326 is True even if the names
        ' are spelt differently. A 0 on either side sends the pair to the name test.
        If a.FactoryCode > 0 AndAlso b.FactoryCode > 0 Then Return a.FactoryCode = b.FactoryCode
        ' Case is ignored, so "wgs_1984" and "WGS_1984" match. Two custom systems with one name
        ' but different parameters also match.
        Return String.Equals(a.Name, b.Name, StringComparison.OrdinalIgnoreCase)
    End Function
    ' The tools call IsSameSpatialReference by these names as well.
    Public Function CompareSpatialReferences(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function SpatialReferencesEqual(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function SpatialReferencesMatch(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function AreSpatialReferencesEqual(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function IsEqualSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function SameSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function AreEqualSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function SpatialReferenceEqual(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function CLSGPTool_CompareSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function EqualSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function CheckIfSameSpatialReference(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function IsSameSn(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function CheckCoordSys(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function mCompareCoordinateSystem(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function
    Public Function bSchechteSpatialReferenz(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return IsSameSpatialReference(a, b)
    End Function

    ''' <summary>The geographic coordinate system of a projected system; any other reference itself.</summary>
    Private Function GeographicOf(ByVal sr As GC.ISpatialReference) As GC.ISpatialReference
        ' Geographic, unknown and Nothing references come back as given; only a projected system
        ' is replaced by its base.
        If TypeOf sr Is GC.IProjectedCoordinateSystem Then Return CType(sr, GC.IProjectedCoordinateSystem).GeographicCoordinateSystem
        Return sr
    End Function

    ''' <summary>
    ''' True when data in reference a projects to reference b without a geographic (datum)
    ''' transformation: both rest on the same geographic coordinate system (see IsSameSpatialReference).
    ''' </summary>
    Public Function CanProject(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        ' E.g. a UTM zone on WGS 1984 and WGS 1984 itself give True. Different datums give False,
        ' and so does an unknown system against a known one.
        Return IsSameSpatialReference(GeographicOf(a), GeographicOf(b))
    End Function
    ' The files call CanProject by these names as well.
    Public Function PrjVerify(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return CanProject(a, b)
    End Function
    ''' <summary>
    ''' IsSameSpatialRef goes through CanProject, not IsSameSpatialReference, so two different
    ''' projections on one datum count as the same here.
    ''' </summary>
    Public Function IsSameSpatialRef(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return CanProject(a, b)
    End Function
    Public Function SpatRefInfoAreEqual(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return CanProject(a, b)
    End Function
    Public Function IsEqualGcs(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return CanProject(a, b)
    End Function
    Public Function pEqualCoordinateSystem(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference) As Boolean
        Return CanProject(a, b)
    End Function

    ''' <summary>
    ''' Lets the user edit or choose a spatial reference in the host's spatial reference dialog, starting
    ''' from sr, with the XY, Z and M domain pages the flags ask for. Nothing when cancelled.
    ''' </summary>
    Public Function GetUserSpatialRef(ByVal sr As GC.ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal hWnd As Integer) As GC.ISpatialReference
        ' A new dialog on each call. DoModalEdit blocks until the user closes it, with hWnd as its
        ' parent window.
        Dim dlg As ESRI.ArcGIS.CatalogUI.ISpatialReferenceDialog = New ESRI.ArcGIS.CatalogUI.SpatialReferenceDialog
        ' The two False arguments are the same for every caller; only the XY, Z and M page flags
        ' vary.
        Return dlg.DoModalEdit(sr, hasXY, hasZ, hasM, False, False, hWnd)
    End Function
    ' The wizards call GetUserSpatialRef by these names as well.
    Public Function ModifySrs(ByVal sr As GC.ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal hWnd As Integer) As GC.ISpatialReference
        Return GetUserSpatialRef(sr, hasXY, hasZ, hasM, hWnd)
    End Function
    Public Function CreateSpatialReference(ByVal sr As GC.ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal hWnd As Integer) As GC.ISpatialReference
        Return GetUserSpatialRef(sr, hasXY, hasZ, hasM, hWnd)
    End Function
    Public Function GetNewSpatialReference(ByVal sr As GC.ISpatialReference, ByVal hasXY As Boolean, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal hWnd As Integer) As GC.ISpatialReference
        Return GetUserSpatialRef(sr, hasXY, hasZ, hasM, hWnd)
    End Function

    ''' <summary>
    ''' The geographic transformation that takes data in reference a to reference b when their datums
    ''' differ, and its direction. The host stand-in defines no predefined transformations, so there is
    ''' none to offer: the result is Nothing and the data is projected without one.
    ''' </summary>
    Public Function TransformationAttributes(ByVal a As GC.ISpatialReference, ByVal b As GC.ISpatialReference, ByRef direction As Integer) As GC.IGeoTransformation
        ' direction is set although no transformation is returned. A caller storing both into
        ' transParam and transDirection thus gets Nothing with Forward, and Placemark then uses a
        ' plain Project.
        direction = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformForward
        Return Nothing
    End Function
#End Region

#Region "Key filters for text boxes"
    ''' <summary>
    ''' KeyPress filter of a text box that takes a number: True (the key is dropped) unless the key is
    ''' a control key, a digit, the culture's decimal separator when the text has none yet, or, with
    ''' allowNegative, a minus sign typed at the start of a text that has none.
    ''' </summary>
    Public Function FilterNumericKey(ByVal tb As TextBox, ByVal keyChar As Char, Optional ByVal allowNegative As Boolean = False) As Boolean
        ' Control keys pass, so Backspace and Ctrl+V keep working. Only typed keys are judged;
        ' pasted text is not checked here.
        If Char.IsControl(keyChar) OrElse Char.IsDigit(keyChar) Then Return False
        ' The text that stays once the key replaces the selection. E.g. with "1.5" fully selected,
        ' kept is empty, so a typed separator is allowed.
        Dim kept As String = tb.Text.Remove(tb.SelectionStart, tb.SelectionLength)
        ' A second separator is dropped because kept already holds one. Under a ',' culture a
        ' typed '.' is not the separator, falls to the final True and is dropped.
        If CStr(keyChar) = GetSepSmbl() Then Return kept.Contains(GetSepSmbl())
        ' A minus passes only at position 0 and only when kept has none, e.g. caret at 0 in "12"
        ' gives "-12". Without allowNegative, every minus is dropped.
        If keyChar = "-"c AndAlso allowNegative Then Return tb.SelectionStart <> 0 OrElse kept.Contains("-")
        Return True
    End Function
    ' The wizards call FilterNumericKey by these names as well.
    Public Function NumericKeyPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        ' These aliases require neg; EnsureLargeNumericInput keeps it optional like
        ' FilterNumericKey.
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function RejectNonNumericKey(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function RejectKey(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function NumbersOnly(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function StringIsNumericOS(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function ValidateKeyNumberPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsStringNumerical87(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function OnKeyPressEdit(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function EnsureLargeNumericInput(ByVal tb As TextBox, ByVal k As Char, Optional ByVal neg As Boolean = False) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function AllowOnlyDecimal(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function FilterDoubleInput(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function TextSelectedEvent(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function NumberControl(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function KeyAscii_Change(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsDecimal(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function ValidDouble(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function TextBoxDecimal(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function GeoCheckKeyPressed(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function FilterDecimalKey(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function CheckNumber(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function limInput(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsNumericKeyPressed(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function TextBox_OnlyFloatValues(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function ev_KeyPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsKeyOK(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function JustDec(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function ValidateText(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function SpecialKeyPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function Validate_Text_NameField(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsInvalidNumericKey(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsKeyRejected(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function KeyPressEsriDoubleText(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function AllowNumberInput(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function ValidateEntry(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function IsValidDecimal(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function DoubleOnly(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    ''' <summary>
    ''' NoNumber and fnValidFCNameKeyPress run the same numeric filter, and True still means the key
    ''' is dropped.
    ''' </summary>
    Public Function NoNumber(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function EvaluaEnterProyectado(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function getNumbersOnlyState(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function CleanKeyPressForTextBox(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function CheckNumeric(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function FilterNumericFloatNegativeInput(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function pf_CheckTBKeyPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function
    Public Function fnValidFCNameKeyPress(ByVal tb As TextBox, ByVal k As Char, ByVal neg As Boolean) As Boolean
        Return FilterNumericKey(tb, k, neg)
    End Function

    ''' <summary>
    ''' KeyPress filter of a text box that takes a whole number: True (the key is dropped) unless the
    ''' key is a digit or a control key.
    ''' </summary>
    Public Function FilterIntegerKey(ByVal tb As TextBox, ByVal keyChar As Char) As Boolean
        ' tb is not read. The separator and the minus are both dropped, so "-5" or "2.5" cannot be
        ' typed.
        Return Not (Char.IsDigit(keyChar) OrElse Char.IsControl(keyChar))
    End Function
    ' The wizards call FilterIntegerKey by these names as well.
    Public Function FilterDigitKey(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function ev_KeyPressNum(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function NoWriteText(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function IsValidChar(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function FilterOnlyDigitsInput(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function pf_CheckDataFieldKeyPress(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function
    Public Function pf_CheckDataINTKeyPress(ByVal tb As TextBox, ByVal k As Char) As Boolean
        Return FilterIntegerKey(tb, k)
    End Function

    ''' <summary>The decimal separator of the current culture.</summary>
    Public Function GetSepSmbl() As String
        ' Read on every call, so a culture change on the thread applies at once: ',' under a
        ' German culture, '.' under an English one.
        Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    End Function

    ''' <summary>A value read from a text table: without the quotes around it and the spaces at its ends.</summary>
    Public Function CleanData(ByVal s As String) As String
        If s Is Nothing Then Return String.Empty
        ' Removes every double quote, not only the outer ones, then trims white space at both
        ' ends. E.g. '  "N 12"  ' gives 'N 12', and 'a"b' gives 'ab'.
        Return s.Replace("""", "").Trim()
    End Function
#End Region

#Region "Window placement"
    ''' <summary>
    ''' Where a form of the given size sits centred on the primary screen's working area: sets x and y
    ''' and returns True (False, leaving them, when the form is larger than the screen).
    ''' </summary>
    Public Function CenterForm(ByRef x As Integer, ByRef y As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' A form wider or taller than the working area leaves x and y as they were.
        If width > area.Width OrElse height > area.Height Then Return False
        ' Left and Top of the area keep the form clear of a taskbar on the left or top. E.g. a
        ' 1920×1040 area at (0,0) and an 800×600 form give x = 560 and y = 220.
        x = area.Left + (area.Width - width) \ 2
        y = area.Top + (area.Height - height) \ 2
        Return True
    End Function
    ''' <summary>
    ''' SetFormPosition and AddFormInScreen only compute a position; neither moves a form.
    ''' </summary>
    Public Function SetFormPosition(ByRef x As Integer, ByRef y As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean
        Return CenterForm(x, y, width, height)
    End Function
    Public Function AddFormInScreen(ByRef x As Integer, ByRef y As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean
        Return CenterForm(x, y, width, height)
    End Function

    ''' <summary>
    ''' Runs first whenever the toolbar control is shown: fills the start-up tables (LookupTables.Initialize)
    ''' that the About, Purchase and Register commands read to enable.
    ''' </summary>
    Public Sub CheckButtons()
        ' Calls LookupTables.Initialize, not the acm call that Initialize makes, and sets no
        ' cursor.
        LookupTables.Initialize()
    End Sub

    ''' <summary>
    ''' The program that opens the purchase page: the web browser registered for http links (registry,
    ''' http\shell\open\command); without one, the system's opener for links.
    ''' </summary>
    Public Function GetLauncherPath() As String
        ' OpenSubKey gives Nothing for a missing key; Using accepts Nothing and disposes only a
        ' real key.
        Using key As MSW.RegistryKey = MSW.Registry.ClassesRoot.OpenSubKey("http\shell\open\command")
            ' GetValue("") reads the key's default value, and TryCast turns a value that is not a
            ' string into Nothing.
            Dim cmd As String = If(key Is Nothing, Nothing, TryCast(key.GetValue(""), String))
            If Not String.IsNullOrEmpty(cmd) Then
                ' A quoted command gives the text between the first two quotes, e.g.
                ' "C:\Apps\web.exe" -url "%1" gives C:\Apps\web.exe. An unquoted command gives the
                ' text before its first space.
                If cmd.StartsWith("""") Then Return cmd.Substring(1, cmd.IndexOf(""""c, 1) - 1)
                Return cmd.Split(" "c)(0)
            End If
        End Using
        ' With no registered command, Unix gets xdg-open and any other platform explorer.exe;
        ' neither is checked to exist.
        Return If(Environment.OSVersion.Platform = PlatformID.Unix, "xdg-open", "explorer.exe")
    End Function
#End Region

#Region "Export to KML"
    ''' <summary>
    ''' The label icons a KML export offers: the label symbol names the export dialog lists, each with
    ''' the icon it stands for (the same table the export wizard builds).
    ''' </summary>
    Public Function CreateStyleTable() As Dictionary(Of String, String)
        Dim t As New Dictionary(Of String, String)
        ' Each pair holds a resource id for the symbol name (the key) and one for the icon (the
        ' value). Dictionary.Add throws if two pairs give the same name.
        For Each pair As Integer() In New Integer()() {New Integer() {76191, 76208}, New Integer() {76335, 76352}, New Integer() {76479, 76494}, New Integer() {76613, 76624}, New Integer() {60890, 76729}, New Integer() {9171, 76836}, New Integer() {60903, 76945}, New Integer() {77056, 77065}, New Integer() {77168, 77181}}
            t.Add(ResourceLoader.ane(pair(0)), ResourceLoader.ane(pair(1)))
        Next
        Return t
    End Function

    ''' <summary>
    ''' A KML colour (aabbggrr, hexadecimal) from a host colour and a layer transparency in percent
    ''' (0 opaque, 100 invisible).
    ''' </summary>
    Public Function ColorToHex(ByVal color As ESRI.ArcGIS.Display.IColor, ByVal transparency As Double) As String
        Dim rgb As Integer = color.RGB
        ' Transparency is clamped to 0–100 and turned into alpha: 0 gives 255 (ff), 100 gives 0,
        ' and 30 gives Math.Round(178.5) = 178 (b2), since Round goes to even.
        Dim alpha As Integer = CInt(Math.Round(255 * (100 - Math.Max(0, Math.Min(100, transparency))) / 100))
        ' IColor.RGB keeps red in the low byte, so bits 16–23, 8–15 and 0–7 give blue, green and
        ' red in KML's order. E.g. pure red (RGB 255) at 0 % gives "ff0000ff".
        Return alpha.ToString("x2") & ((rgb >> 16) And &HFF).ToString("x2") & ((rgb >> 8) And &HFF).ToString("x2") & (rgb And &HFF).ToString("x2")
    End Function

    ''' <summary>The KML id of a layer's style for one class key (the layer name alone for a single symbol).</summary>
    Private Function KmlStyleId(ByVal layerName As String, ByVal key As String) As String
        ' Any character other than an ASCII letter, digit or underscore becomes '_'. E.g. layer
        ' "Roads 2" with key "A-1" gives "Roads_2_A_1", so keys "A-1" and "A 1" give the same id.
        Return System.Text.RegularExpressions.Regex.Replace(layerName & "_" & key, "[^A-Za-z0-9_]", "_")
    End Function

    ''' <summary>
    ''' Writes a layer's KML styles: one Style for each symbol class of layer.styleDictionary (whose
    ''' values hold fill colour, line colour and size split by the separator 63065, as the wizard joins
    ''' them, or line colour, fill colour and size joined by kComma1, as the tool joins them), with the
    ''' icon of the layer's label symbol taken from iconTable for point layers, and the layer's labels
    ''' at its label scale (hidden, scale 0, when it is not labelled), as the placemarks name these styles.
    ''' </summary>
    Public Sub KmlStyles(ByVal layer As LayerSettings, ByVal writer As System.Xml.XmlWriter, ByVal iconTable As Dictionary(Of String, String))
        ' Returns before writing, so a layer without a dictionary adds no Style elements.
        If layer.styleDictionary Is Nothing Then Return
        For Each cls As KeyValuePair(Of String, String) In layer.styleDictionary
            ' The 75361 entry names the default class that Placemark uses; it holds no colours, so
            ' no Style is written for it.
            If cls.Key = ResourceLoader.ane(75361) Then Continue For
            ' First tries the wizard's joining with resource 63065: fill at 0, line at 1, size at
            ' 2, hence lineAt = 1.
            Dim parts() As String = Split(cls.Value, ResourceLoader.ane(63065)), lineAt As Integer = 1
            ' Fewer than three parts means the tool's joining with kComma1, which has the line
            ' first, so lineAt becomes 0.
            If parts.Length < 3 Then parts = Split(cls.Value, JalneVik.LORBEVANGlobals88.kComma1) : lineAt = 0
            ' A value that yields fewer than three parts either way is passed over, and no Style
            ' is written for that class.
            If parts.Length < 3 Then Continue For
            writer.WriteStartElement("Style")
            writer.WriteAttributeString("id", KmlStyleId(layer.layerName, cls.Key))
            If layer.layerType = ResourceLoader.ane(16459) OrElse layer.layerType = ResourceLoader.ane(54208) OrElse layer.layerType = JalneVik.LORBEVANGlobals88.kPoint_CV OrElse layer.layerType = JalneVik.LORBEVANGlobals88.kMultiPoint_CV Then
                writer.WriteStartElement("IconStyle")
                ' Point layers take part 0 as the icon colour in either joining; lineAt plays no
                ' part in this branch.
                writer.WriteElementString("color", parts(0))
                ' The size part is written as the icon scale exactly as stored, so it must already
                ' be in invariant number form.
                writer.WriteElementString("scale", parts(2))
                ' The icon is written only when the table, the symbol name and its entry all
                ' exist.
                If iconTable IsNot Nothing AndAlso layer.labelSymbol IsNot Nothing AndAlso iconTable.ContainsKey(layer.labelSymbol) Then
                    writer.WriteStartElement("Icon") : writer.WriteElementString("href", iconTable(layer.labelSymbol)) : writer.WriteEndElement()
                End If
                writer.WriteEndElement()
            Else
                writer.WriteStartElement("LineStyle")
                writer.WriteElementString("color", parts(lineAt))
                writer.WriteElementString("width", parts(2))
                writer.WriteEndElement()
                writer.WriteStartElement("PolyStyle")
                ' 1 - lineAt is the other index: the fill is at 0 in the wizard's joining and at 1
                ' in the tool's.
                writer.WriteElementString("color", parts(1 - lineAt))
                writer.WriteEndElement()
            End If
            writer.WriteStartElement("LabelStyle")
            ' If(..., labelScale, 0) is a Double, formatted invariantly so the decimal point is
            ' '.' in any culture. E.g. 1.2 gives "1.2", and an unlabelled layer gives "0".
            writer.WriteElementString("scale", If(layer.bLabel, layer.labelScale, 0).ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
            ' Closes the Style opened for this class.
            writer.WriteEndElement()
        Next
    End Sub

    ''' <summary>
    ''' Writes a layer's label style: its labels shown at the layer's label scale, or hidden (scale 0)
    ''' when the layer is not labelled.
    ''' </summary>
    Public Sub KmlGroups(ByVal layer As LayerSettings, ByVal writer As System.Xml.XmlWriter)
        writer.WriteStartElement("Style")
        ' The id is the layer name plus "_label" after KmlStyleId's replacement, so it matches a
        ' class style id only if a class key is itself "label".
        writer.WriteAttributeString("id", KmlStyleId(layer.layerName, "label"))
        writer.WriteStartElement("LabelStyle")
        writer.WriteElementString("scale", If(layer.bLabel, layer.labelScale, 0).ToString(Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes one feature as a KML Placemark named name: its shape projected to gcs (through the
    ''' layer's transformation when it has one), coordinates rounded to precision decimals, heights
    ''' raised by zOffset and, for a height from a field (the tool's kRelativeC_CV, the wizard's 75831,
    ''' layerZValue naming the field), by the feature's value of that field, with the altitude mode,
    ''' extrude and tessellate values the caller passes; heights in feet (the tool's kFt_CV) are written
    ''' in metres. The style is the layer's style for the class after the separator 66599 in name, if
    ''' any, else for the class its default entry names (the tool's kDefault_CV, the wizard's 75361 of
    ''' one symbol).
    ''' </summary>
    Public Sub Placemark(ByVal feature As G.IFeature, ByVal layer As LayerSettings, ByVal writer As System.Xml.XmlWriter, ByVal precision As Integer, ByVal zOffset As Double, ByVal altitudeMode As String, ByVal extrude As String, ByVal tessellate As String, ByVal name As String, ByVal gcs As GC.ISpatialReference)
        ' ShapeCopy, so the projection below changes only this copy, not the stored feature.
        Dim shp As GC.IGeometry = feature.ShapeCopy
        ' A missing or empty shape writes no Placemark at all.
        If shp Is Nothing OrElse shp.IsEmpty Then Return
        ' Without gcs the coordinates stay in the layer's own reference.
        If gcs IsNot Nothing Then
            If layer.transParam IsNot Nothing Then
                ' ProjectEx needs the IGeometry2 cast; its trailing False, 0, 0 are the same for
                ' every feature.
                CType(shp, GC.IGeometry2).ProjectEx(gcs, CType(layer.transDirection, ESRI.ArcGIS.Geometry.esriTransformDirection), layer.transParam, False, 0, 0)
            Else
                shp.Project(gcs)
            End If
        End If
        ' The class key, when present, is the second part after splitting on resource 66599; later
        ' parts are ignored.
        Dim parts() As String = Split(name, ResourceLoader.ane(66599))
        writer.WriteStartElement("Placemark")
        ' The whole name, separator and class key included, becomes the visible name.
        writer.WriteElementString("name", name)
        Dim dflt As String = Nothing
        ' The fallback order is the kDefault_CV entry, then the 75361 entry, then the layer name.
        ' TryGetValue sets dflt to Nothing on a miss, which is why the last step assigns it
        ' afresh.
        If layer.styleDictionary Is Nothing OrElse Not (layer.styleDictionary.TryGetValue(JalneVik.LORBEVANGlobals88.kDefault_CV, dflt) OrElse layer.styleDictionary.TryGetValue(ResourceLoader.ane(75361), dflt)) Then dflt = layer.layerName
        ' "#" points styleUrl at a Style in the same document, built by the same id rule as
        ' KmlStyles. E.g. layer "Roads" with class "A" gives "#Roads_A".
        writer.WriteElementString("styleUrl", "#" & KmlStyleId(layer.layerName, If(parts.Length > 1, parts(1), dflt)))
        ' iZ stays -1 unless the height comes from a field; FindField also gives -1 for a missing
        ' field.
        Dim iZ As Integer = If(layer.layerZFrom = JalneVik.LORBEVANGlobals88.kRelativeC_CV OrElse layer.layerZFrom = ResourceLoader.ane(75831), feature.Fields.FindField(If(layer.layerZValue, "")), -1)
        ' A null or text value leaves zOffset as it was. zOffset is a ByVal copy, so the caller's
        ' value does not change.
        If iZ >= 0 AndAlso IsNumeric(feature.Value(iZ)) Then zOffset += CDbl(feature.Value(iZ))
        ' KML altitudes are in metres.
        Dim zFactor As Double = If(layer.layerZUnits = JalneVik.LORBEVANGlobals88.kFt_CV, 0.3048, 1)
        ' The invariant culture keeps '.' as the decimal point, so the commas between x, y and z
        ' stay unambiguous.
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        ' Builds space-separated x,y,z triples in KML order; with a geographic gcs, x is longitude
        ' and y latitude.
        Dim coords = Function(pc As GC.IPointCollection) As String
                         Dim sb As New System.Text.StringBuilder
                         For i As Integer = 0 To pc.PointCount - 1
                             Dim p As GC.IPoint = pc.Point(i)
                             ' Each point's height is its own Z (0 without hasZ or for NaN) plus
                             ' zOffset, then scaled. E.g. Z 10 ft with offset 5 under kFt_CV gives
                             ' 15 × 0.3048 = 4.572. X and Y are rounded, Z is not.
                             Dim z As Double = (If(layer.hasZ AndAlso Not Double.IsNaN(p.Z), p.Z, 0) + zOffset) * zFactor
                             sb.Append(Math.Round(p.X, precision).ToString(inv)).Append(",").Append(Math.Round(p.Y, precision).ToString(inv)).Append(",").Append(z.ToString(inv)).Append(" ")
                         Next
                         ' TrimEnd drops the space after the last triple.
                         Return sb.ToString().TrimEnd()
                     End Function
        ' Opens a geometry element and writes its three flags; the caller then writes the
        ' coordinates and closes the element.
        Dim open = Sub(element As String)
                       writer.WriteStartElement(element)
                       writer.WriteElementString("extrude", extrude)
                       writer.WriteElementString("tessellate", tessellate)
                       writer.WriteElementString("altitudeMode", altitudeMode)
                   End Sub
        ' Every shape is wrapped in a MultiGeometry, even a single point.
        writer.WriteStartElement("MultiGeometry")
        Select Case shp.GeometryType
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                ' A one-point Multipoint lets the same coords function serve every geometry type.
                Dim pc As GC.IPointCollection = New GC.Multipoint
                pc.AddPoint(CType(shp, GC.IPoint))
                open("Point") : writer.WriteElementString("coordinates", coords(pc)) : writer.WriteEndElement()
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                Dim pc As GC.IPointCollection = CType(shp, GC.IPointCollection)
                ' Each point of a multipoint becomes its own Point element.
                For i As Integer = 0 To pc.PointCount - 1
                    Dim one As GC.IPointCollection = New GC.Multipoint
                    one.AddPoint(pc.Point(i))
                    open("Point") : writer.WriteElementString("coordinates", coords(one)) : writer.WriteEndElement()
                Next
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                Dim paths As GC.IGeometryCollection = CType(shp, GC.IGeometryCollection)
                ' Each path of a polyline becomes its own LineString, so a two-part line gives
                ' two.
                For i As Integer = 0 To paths.GeometryCount - 1
                    open("LineString") : writer.WriteElementString("coordinates", coords(CType(paths.Geometry(i), GC.IPointCollection))) : writer.WriteEndElement()
                Next
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                Dim rings As GC.IGeometryCollection = CType(shp, GC.IGeometryCollection)
                Dim inPolygon As Boolean = False
                For i As Integer = 0 To rings.GeometryCount - 1
                    Dim ring As GC.IRing = CType(rings.Geometry(i), GC.IRing)
                    ' An exterior ring closes any open Polygon and starts a new one, so a
                    ' multipart polygon gives several Polygon elements.
                    If ring.IsExterior Then
                        If inPolygon Then writer.WriteEndElement()
                        open("Polygon") : inPolygon = True
                    ElseIf Not inPolygon Then
                        ' An interior ring met before any exterior ring has no Polygon to join and
                        ' is skipped.
                        Continue For
                    End If
                    ' An interior ring goes into the Polygon opened most recently, as an inner
                    ' boundary.
                    writer.WriteStartElement(If(ring.IsExterior, "outerBoundaryIs", "innerBoundaryIs"))
                    writer.WriteStartElement("LinearRing")
                    writer.WriteElementString("coordinates", coords(CType(ring, GC.IPointCollection)))
                    writer.WriteEndElement() : writer.WriteEndElement()
                Next
                ' Closes the last Polygon, which no later exterior ring has closed.
                If inPolygon Then writer.WriteEndElement()
        End Select
        ' Closes MultiGeometry; the next line closes Placemark.
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub
#End Region

End Module
End Namespace
