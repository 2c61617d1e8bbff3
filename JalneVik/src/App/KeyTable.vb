Imports ESRI.ArcGIS.Geodatabase

Namespace App
''' <summary>
''' With no access modifier the module is Friend, so its Public members are visible only inside this
''' assembly, and callers name them without the module's name. The key check, the feature limit and
''' the input check are independent apart from gc consulting IsRegistered, and every name in the
''' regions at the end forwards to one of IsValid, GetKey, fc, gc or ew.
''' </summary>
Module KeyTable

    ''' <summary>
    ''' Hex-encoded constants. The first has 128 hex digits, which is 64 bytes.
    ''' </summary>
    Public Const PrimaryKeyHex As String = "1DAB68CD0AF54C08327A132C015B8F2B4D6DB0B9540B26BBC9E8D2CCB85B1BF93BADFC79FAB8C369360D204DA525FC835294955E0935DED2055D5DEE6BB5F160"
    Public Const SecondaryKeyHex As String = "8414DEC5D02C11875C8D8FCBF323B7D8D9B7B4464A8718B7CA80514C237A2EF8"
    Public Const TertiaryKeyHex As String = "DD5F69B1FB85C7291C6CAE4541FA8451EA74272A84D3539FA268E91BD10060E098BC4C8E39D3298A76E64CBFFFA41B059E32F1C8C72D675E755D9F0FE161F81347A89694A8220EF6E163C9A2C343B7D4"
    ''' <summary>
    ''' Never created with New here, so it is Nothing until assigned.
    ''' </summary>
    Friend LookupTable As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' A layer's feature count against a limit of the unregistered product (the files pass 100).
    ''' </summary>
    Public Structure FeatureCountLimit
        ''' <summary>
        ''' Limit is the highest count that still passes, because gc tests Count &lt;= Limit: a
        ''' count equal to the limit is accepted.
        ''' </summary>
        Public Limit As Integer
        ''' <summary>
        ''' Count holds whatever the caller passes. Nothing in this module reads it from a layer.
        ''' </summary>
        Public Count As Integer
    End Structure

#Region "Licence"
    ''' <summary>
    ''' The stored licence key: the value named by resource 81, the one the About box reads as the key.
    ''' Empty when none is stored. Nothing in this code stores one.
    ''' </summary>
    Public Function GetKey() As String
        ' ResourceLoader supplies the name of the value and TempPathResolver reads the value under
        ' that name. GetKey adds no parsing, so the result is the stored text exactly as it was
        ' read.
        Return TempPathResolver.ReadValue(ResourceLoader.GetString(81))
    End Function

    ''' <summary>
    ''' Whether a key holds. With no argument the stored key is tested. A Boolean is the result of a
    ''' check made before and is passed on (the files write CheckLicensedControl(CheckLicense())).
    ''' This code holds no key scheme: the hex constants above name no algorithm and no format, so no
    ''' key can be verified, and none is accepted. The product stays unregistered, whatever is stored.
    ''' </summary>
    Public Function IsValid(Optional ByVal key As Object = Nothing) As Boolean
        ' An omitted key and an explicit Nothing both read the stored key. GetKey is typed String,
        ' so that value never passes the Boolean test below and ends at False.
        If key Is Nothing Then key = GetKey()
        ' A Boolean passes through unchanged: IsValid(True) is True and IsValid(False) is False.
        If TypeOf key Is Boolean Then Return CBool(key)
        ' Every other value, a key string included, gives False.
        Return False
    End Function

    ''' <summary>
    ''' True only when the stored key holds (see IsValid). Without it the product runs unregistered:
    ''' the feature limits apply and the tools' licence gates refuse.
    ''' </summary>
    Public Function IsRegistered() As Boolean
        ' IsValid without an argument always ends at False, as traced above, so IsRegistered is
        ' False on every call and never lifts a feature limit in gc.
        Return IsValid()
    End Function

    ''' <summary>
    ''' The key the About box checks for a server licence. No key algorithm is in this code, so no key
    ''' is computed and the check that follows refuses.
    ''' </summary>
    Public Function ComputeKey(ByVal product As String, ByVal version As String, ByVal keyText As String, ByVal count As Integer) As String
        ' Returns String.Empty for every combination of arguments, so any comparison against a
        ' typed key finds no match.
        Return String.Empty
    End Function

    ''' <summary>
    ''' The registration details the About box shows. Unregistered, registration tells so
    ''' (SharedDefinitions.NotLicensedMessage) and the result is False.
    ''' </summary>
    Public Function GetVelriVanVersion_New(ByRef registration As String, ByRef licensedTo As String) As Boolean
        Dim registered As Boolean = IsRegistered()
        ' registered is False, because IsRegistered always is, so registration receives
        ' NotLicensedMessage.
        registration = If(registered, GetKey(), SharedDefinitions.NotLicensedMessage)
        ' licensedTo is emptied on every call, so the caller's earlier text never remains on show.
        licensedTo = String.Empty
        Return registered
    End Function

    ''' <summary>
    ''' The licence server's stand-in. There is no licence server in this build: every request is refused.
    ''' </summary>
    Private Function AskLicenceServer() As Boolean
        ' Every request routed through here ends at False.
        Return False
    End Function

    ''' <summary>Gives a concurrent licence back to the licence server.</summary>
    Public Function ReturnLicense() As Boolean
        ' The result is AskLicenceServer's False; no licence is handed back anywhere.
        Return AskLicenceServer()
    End Function

    ''' <summary>Whether a concurrent licence is checked out from the licence server.</summary>
    Public Function ExtensionCheckedOut() As Boolean
        ' Always False, since AskLicenceServer never reports a checked-out licence.
        Return AskLicenceServer()
    End Function
#End Region

#Region "Feature limit"
    ''' <summary>
    ''' Pairs a layer's feature count with the limit that the unregistered product puts on it.
    ''' </summary>
    Public Function fc(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        ' No check is made here. Zero or negative values are stored as given, and the pass or fail
        ' decision is left to gc.
        Return New FeatureCountLimit With {.Limit = limit, .Count = count}
    End Function

    ''' <summary>
    ''' True when the layer may be processed: it has no more features than the limit, or the product
    ''' is registered. Otherwise the limit's message from SharedDefinitions is written to the log and
    ''' the result is False.
    ''' </summary>
    Public Function gc(ByVal test As FeatureCountLimit) As Boolean
        ' The count test runs first, and OrElse skips IsRegistered when it passes. Example: limit
        ' 100 with count 100 returns True with no message; count 101 reaches IsRegistered, which
        ' is False, so the message is shown and False is returned.
        If test.Count <= test.Limit OrElse IsRegistered() Then Return True
        ' LimitMessage picks the text from the limit, and it is shown through
        ' DialogHelper.ShowMessage under the product's display title.
        DialogHelper.ShowMessage(LimitMessage(test.Limit), SharedDefinitions.DisplayTitle, True)
        Return False
    End Function

    ''' <summary>The message of SharedDefinitions for a limit: the 100 and the 300 feature texts.</summary>
    Friend Function LimitMessage(ByVal limit As Integer) As String
        ' Only 100 and 300 have texts of their own. Any other limit, for example 500 or 0, gets
        ' LayerSizeLimitMessage.
        Select Case limit
            Case 100 : Return SharedDefinitions.OneLayerLimitMessage
            Case 300 : Return SharedDefinitions.Layer300LimitMessage
            Case Else : Return SharedDefinitions.LayerSizeLimitMessage
        End Select
    End Function

    ''' <summary>CleanContoursWizard asks IsLicensed about a feature limit: the limit check (gc).</summary>
    Public Function IsLicensed(ByVal test As FeatureCountLimit) As Boolean
        ' This overload takes a FeatureCountLimit, so a pair binds here as the exact match. A call
        ' with no argument or with any other value binds to IsLicensed(key) in the key-check names
        ' and tests the key instead.
        Return gc(test)
    End Function
#End Region

#Region "Input check"
    ''' <summary>
    ''' The check a wizard makes on its input class, and on its second class when it has one, before it
    ''' builds: the class must be open and its dataset must still exist in its workspace. On failure
    ''' message says which class is missing; on success message is left as it is.
    ''' </summary>
    Public Function ew(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        ' A missing input class fails immediately, before the loop, with its own message.
        If inClass Is Nothing Then
            message = "The input feature class is not available."
            Return False
        End If
        ' Both classes go through one loop. A Nothing otherClass becomes Nothing after TryCast and
        ' is skipped, so a one-class caller passes Nothing and only the input is checked.
        For Each featClass As IFeatureClass In {inClass, otherClass}
            Dim ds As IDataset = TryCast(featClass, IDataset)
            ' A class that is not an IDataset has no name to look up and counts as present.
            If ds Is Nothing Then Continue For
            ' A workspace that does not implement IWorkspace2 cannot be asked NameExists, so the
            ' class counts as present.
            Dim ws As IWorkspace2 = TryCast(ds.Workspace, IWorkspace2)
            ' The input is checked before the second class, so when both are gone the message
            ' names the input.
            If ws IsNot Nothing AndAlso Not ws.NameExists(esriDatasetType.esriDTFeatureClass, ds.Name) Then
                ' The message gives the dataset's name and the workspace's PathName, so the user
                ' can see which class and which location failed.
                message = "The feature class " & ds.Name & " does not exist in " & ws.PathName & "."
                Return False
            End If
        Next
        ' Reached when each class either exists in its workspace or could not be asked.
        Return True
    End Function
#End Region

    ' The files call the members above by many names; each name below calls the member it stands for.
#Region "Names of the key check"
    ''' <summary>
    ''' Every name from here to the end of this region takes the same optional key and returns
    ''' IsValid(key). With no argument it reads the stored key and returns False; with a Boolean it
    ''' returns that Boolean.
    ''' </summary>
    Public Function CanCheckoutLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No network service or licence server is contacted; the answer comes from IsValid alone.
    ''' </summary>
    Public Function ChckOnLineInit(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function Check4Licence(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No map documents or edit sessions are inspected. The result is IsValid(key), False when
    ''' called without an argument.
    ''' </summary>
    Public Function Check_AllOpenMxdEditSessionStatus(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckAdvancedLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckAnalysisLicence(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckAvailability(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckBasicLic(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckBasicLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No platform licence is queried; the result is only IsValid(key).
    ''' </summary>
    Public Function CheckEsriLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckExtension(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckExtensionLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckExtensions(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckGeodatabaseLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckGPLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function checkInAct(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckIt(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' A key string passed here gives False, because IsValid accepts only a Boolean. The hex
    ''' constants above are never compared with it.
    ''' </summary>
    Public Function CheckKey(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckKeyCode(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicence(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicenceOption(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' CheckLicense() without an argument returns False, and that Boolean is what the outer call
    ''' receives in CheckLicensedControl(CheckLicense()).
    ''' </summary>
    Public Function CheckLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicense2(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicenseCode(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicensedBase(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' A Boolean argument passes through IsValid unchanged, so the outer call returns exactly what
    ''' the inner check returned; called without one, it reads the stored key and returns False.
    ''' </summary>
    Public Function CheckLicensedControl(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckLicenses(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckOEMLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No operating system test is made. The name forwards to IsValid like its neighbours.
    ''' </summary>
    Public Function CheckOS(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckOutExtension(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckOutLicences(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckOutLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' A password string is treated like any other non-Boolean value and gives False.
    ''' </summary>
    Public Function CheckPassword(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckProduct(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function CheckValidInstall(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No version numbers are compared; the result is IsValid(key).
    ''' </summary>
    Public Function CheckVersion(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' Returns True only for a True argument. It does not stop or start any tool itself.
    ''' </summary>
    Public Function EnableStopExecutionOfToolInMS(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ETIsLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ETTest_Extensions(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ExtensionEnabled(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' ff(True) returns True and ff() returns False, both through IsValid.
    ''' </summary>
    Public Function ff(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function fLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function FMELicensing(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function gb(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function GetLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function GetStatus(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function GPLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function GpLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function GSCheck(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function gsetCheckoutExtensions(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function HasExtension(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function HasExtensionLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function HasFeature(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function HasLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No extension licence is checked out or queried; the answer is only IsValid(key).
    ''' </summary>
    Public Function Is3DLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsAnalysisLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsArcInfoLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsAvailable(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsBasicInSession(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsCheckedOut(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsEnabled(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsExtensionCodeAvailable(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsExtensionEnabled(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsExtensionLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsFeatureEnabled(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsFromServer2Licensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsFunctionEnabled(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsInitialized(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsKeyValid(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsLevelAllowed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsLicenceValid(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsLicenseAvailable(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' IsLicensed() and IsLicensed(True) bind here, because the argument is not a
    ''' FeatureCountLimit. A pair binds to the overload in the feature-limit region, which runs gc
    ''' instead.
    ''' </summary>
    Public Function IsLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsLicensedFor(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsLicenseValid(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsModuleLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsOK(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsPlatformLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsProductLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function isRunnableFunction(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsStandardLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsToolLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsValidDataFrame(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsValidKey(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsValidLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function IsValidProduct(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function KeepGoing(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function LicenseCheck(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function Licensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function LicenseManagerKeycodeValid(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function LicenseState(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function licFound(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' No date or expiry is read; the result is the same as IsValid(key).
    ''' </summary>
    Public Function LM_ExpirationCheck(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function LORBEVANLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function MatchesLicence(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function mdCheckVersionNo(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function proc_IsLicensed(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ProdLevelGP(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function RunCheck(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' Nothing is stored: the key is only tested by IsValid, and the value GetKey reads stays as it
    ''' was.
    ''' </summary>
    Public Function SetLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function StartLicensing(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' Nothing is unlocked here; the result is IsValid(key), False unless a True Boolean is passed.
    ''' </summary>
    Public Function UnlockAdvancedETTools(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function UnlockExecuteFunction(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ValidateExtensionLicenses(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ValidateKey(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ValidateLicense(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ValidateProduct(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    Public Function ValidCheck(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
    ''' <summary>
    ''' Nothing is written; the call only returns IsValid(key).
    ''' </summary>
    Public Function WriteLastRun(Optional ByVal key As Object = Nothing) As Boolean
        Return IsValid(key)
    End Function
#End Region
#Region "Names of the key reader"
    ''' <summary>
    ''' Every name from here to the end of this region returns GetKey() unchanged, the stored key
    ''' text. None of them reads any other value.
    ''' </summary>
    Public Function ChckOnLine() As String
        Return GetKey()
    End Function
    Public Function Check4Licence_get() As String
        Return GetKey()
    End Function
    Public Function CheckAdvancedtheme() As String
        Return GetKey()
    End Function
    Public Function CheckForExtension() As String
        Return GetKey()
    End Function
    Public Function CheckIf() As String
        Return GetKey()
    End Function
    Public Function CheckLicenceString() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Returns the stored key text rather than a numeric level.
    ''' </summary>
    Public Function CurrentLevel() As String
        Return GetKey()
    End Function
    Public Function emPassword() As String
        Return GetKey()
    End Function
    Public Function ExtensionCode() As String
        Return GetKey()
    End Function
    Public Function fcetInternalTrial() As String
        Return GetKey()
    End Function
    Public Function fd() As String
        Return GetKey()
    End Function
    Public Function FeatureKey() As String
        Return GetKey()
    End Function
    Public Function FeatureLevel() As String
        Return GetKey()
    End Function
    Public Function FocusDataFrameName() As String
        Return GetKey()
    End Function
    Public Function fProduct() As String
        Return GetKey()
    End Function
    Public Function gestExtensionSpatialAnalyst() As String
        Return GetKey()
    End Function
    Public Function Get3DAnalyst() As String
        Return GetKey()
    End Function
    Public Function GetAdvancedFunctions() As String
        Return GetKey()
    End Function
    Public Function GetAvailability() As String
        Return GetKey()
    End Function
    Public Function getAvTrue() As String
        Return GetKey()
    End Function
    Public Function GetCurrentProduct() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Returns the stored key text, not a count of days, so a caller converting it to a number gets
    ''' whatever that text holds.
    ''' </summary>
    Public Function GetDaysFromLastInstall() As String
        Return GetKey()
    End Function
    Public Function GetDesktopLicence() As String
        Return GetKey()
    End Function
    Public Function GetEditLicenseLevel() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' No encryption or decryption takes place; the text comes back exactly as stored.
    ''' </summary>
    Public Function getEncryptedLine() As String
        Return GetKey()
    End Function
    Public Function GetExtension() As String
        Return GetKey()
    End Function
    Public Function GetExtensionCode() As String
        Return GetKey()
    End Function
    Public Function GetExtensionID() As String
        Return GetKey()
    End Function
    Public Function GetExtensionKey() As String
        Return GetKey()
    End Function
    Public Function GetExtensions() As String
        Return GetKey()
    End Function
    Public Function GetExtensionStatus() As String
        Return GetKey()
    End Function
    Public Function GetFeatureKey() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Returns the stored key text. None of the hex constants above is returned by any name here.
    ''' </summary>
    Public Function GetGeodatabaseHex() As String
        Return GetKey()
    End Function
    Public Function GetLicenceCode() As String
        Return GetKey()
    End Function
    Public Function GetLicenceType() As String
        Return GetKey()
    End Function
    Public Function GetLicenseCode() As String
        Return GetKey()
    End Function
    Public Function GetLicenseKey() As String
        Return GetKey()
    End Function
    Public Function GetLicenseLevel() As String
        Return GetKey()
    End Function
    Public Function GetLicenseManager() As String
        Return GetKey()
    End Function
    Public Function GetLicenseProductCode() As String
        Return GetKey()
    End Function
    Public Function GetLicenseType() As String
        Return GetKey()
    End Function
    Public Function GetLocation() As String
        Return GetKey()
    End Function
    Public Function GetNamExtension() As String
        Return GetKey()
    End Function
    Public Function GetOEMKeyStatus() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' No operating system is queried; the stored key text is returned.
    ''' </summary>
    Public Function GetOS() As String
        Return GetKey()
    End Function
    Public Function GetPassword() As String
        Return GetKey()
    End Function
    Public Function GetPlatForm() As String
        Return GetKey()
    End Function
    Public Function GetProductCode() As String
        Return GetKey()
    End Function
    Public Function GetProductInfo() As String
        Return GetKey()
    End Function
    Public Function GetProductKey() As String
        Return GetKey()
    End Function
    Public Function GetUnCheckFunction() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Returns the stored key text, not a version number.
    ''' </summary>
    Public Function GetVersion() As String
        Return GetKey()
    End Function
    Public Function GetVersionCode() As String
        Return GetKey()
    End Function
    Public Function GetVersionNo() As String
        Return GetKey()
    End Function
    Public Function GpGetLicense() As String
        Return GetKey()
    End Function
    Public Function GSCode() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Returns the stored key text rather than a folder.
    ''' </summary>
    Public Function InstallationDirectory() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' Unlike the Boolean checks, this returns the stored key as a String.
    ''' </summary>
    Public Function IsExtLicensed() As String
        Return GetKey()
    End Function
    Public Function LicenseKey() As String
        Return GetKey()
    End Function
    Public Function LicenseLevel() As String
        Return GetKey()
    End Function
    Public Function LicenseManagerKeycode() As String
        Return GetKey()
    End Function
    Public Function ProductCode() As String
        Return GetKey()
    End Function
    Public Function ProductLevel() As String
        Return GetKey()
    End Function
    Public Function ReadKey() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' No record of an earlier run is read; the stored key text is returned.
    ''' </summary>
    Public Function ReadLastRun() As String
        Return GetKey()
    End Function
    ''' <summary>
    ''' ReturnLicence, spelled with "c", is a String reader of the stored key. ReturnLicense,
    ''' spelled with "s", is the Boolean in the licence region that always returns False.
    ''' </summary>
    Public Function ReturnLicence() As String
        Return GetKey()
    End Function
    Public Function UsingLicense() As String
        Return GetKey()
    End Function
#End Region
#Region "Names of the feature limit"
    ''' <summary>
    ''' Each name from here to CheckBlockSize only builds a pair through fc, taking limit first and
    ''' count second. No count is compared until the pair reaches gc or one of its names.
    ''' </summary>
    Public Function ApplyFeatureLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CalculateLoad(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CalculateThreshold(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CheckCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CheckFeatureCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' This shares its name with the CheckFeatureLimit that takes a pair, so
    ''' CheckFeatureLimit(CheckFeatureLimit(100, n)) first builds the pair and then tests it.
    ''' </summary>
    Public Function CheckFeatureLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' CheckLimit is overloaded the same way: the (limit, count) form builds a pair, and the form
    ''' taking a pair runs gc.
    ''' </summary>
    Public Function CheckLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CheckMaxAttributesIntersections(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CheckShapeCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CheckTableRecCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CompareFeatureLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function CompareLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ComputeLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' Only builds the pair; no progress bar value is computed.
    ''' </summary>
    Public Function create_Num_For_Progres_Bar(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ET_LimitCheck(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function EvaluateLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function FeatureLayerRecordsCountHavegtr(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function FeatureLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function featureNumberGreaterThan(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetCheckCode(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function getFeatureCountStatus(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetFeatureLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetFeatureLimitCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetLimit(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetLimitCode(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetLimitValue(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function GetSafeCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function Layer_Count(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' The parameter is featureLimit rather than limit because in Visual Basic a parameter may not
    ''' share the name of its own function. It is still passed as fc's limit.
    ''' </summary>
    Public Function Limit(ByVal featureLimit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(featureLimit, count)
    End Function
    Public Function LimitCheck(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function LimitCode(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function LimitCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function LimitFeatureCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function LimitObjectCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' No maximum is taken. MathMax(100, 250) stores Limit 100 and Count 250, a pair that gc then
    ''' refuses.
    ''' </summary>
    Public Function MathMax(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' No multiplication takes place; the two values are stored exactly as given.
    ''' </summary>
    Public Function MultiplyCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' No multiplication takes place, so the Integer arguments cannot overflow here.
    ''' </summary>
    Public Function MultiplyLong(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ofBlockSize(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function PercentOfVisibleDS(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ProgressInterval(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ReturnFeatCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function ScaleCount(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    Public Function SetProgressPosition(ByVal limit As Integer, ByVal count As Integer) As FeatureCountLimit
        Return fc(limit, count)
    End Function
    ''' <summary>
    ''' Every name from here to the end of this region tests a pair through gc. Since IsRegistered
    ''' is False, each returns True only when Count &lt;= Limit, and otherwise shows the limit's
    ''' message and returns False.
    ''' </summary>
    Public Function CheckBlockSize(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckEvaluationLimit(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckFeatureLimit(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckLimit(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckNbElts(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckRecordCount(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function CheckThreshold(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function ET_IsValid(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    ''' <summary>
    ''' True means the count is at most the limit, for example 80 against 100. A count above the
    ''' limit returns False.
    ''' </summary>
    Public Function FeatureIsBigEnough(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function goodVectorObjects(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsAllowed(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsCountAccepted(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsLimitAllowed(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    ''' <summary>
    ''' Like the other names in this region it returns gc's answer, after the message when the count
    ''' is over.
    ''' </summary>
    Public Function IsNumberNodeOut(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function isProgBar_Num(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsProgressOk(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsWithinFeatureLimit(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function IsWithinLimit(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function MakeONprogress(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function Object_Verifica(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function prFullCan(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    ''' <summary>
    ''' No progress display is set up. On a count over the limit the message is shown and False
    ''' returned.
    ''' </summary>
    Public Function ProgressUpdateInitialize(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function ShowThreshold(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    Public Function TestRowLimits(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
    ''' <summary>
    ''' Example: a pair of limit 300 and count 301 shows Layer300LimitMessage and returns False.
    ''' </summary>
    Public Function ValidateFeatCount(ByVal test As FeatureCountLimit) As Boolean
        Return gc(test)
    End Function
#End Region
#Region "Names of the input check"
    ''' <summary>
    ''' Each name in this region forwards to ew with the same arguments, so message is written only
    ''' on failure and a Nothing otherClass checks just the input.
    ''' </summary>
    Public Function CheckDataset(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckDatasetName(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckDescription(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckExist(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckFeatureClass(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' No lock is taken or tested; only the classes' existence is checked.
    ''' </summary>
    Public Function CheckFeatureClassLock(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' No features are counted and no envelope is read.
    ''' </summary>
    Public Function CheckFeatureCountEnvelope(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckGeocodeLayers(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckGeodataset(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' No features are compared; only the two classes' existence is checked.
    ''' </summary>
    Public Function checkIdenticalFeature(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckInput(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function checkInputClass(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckInputFeatures(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function CheckTwoFeatureClasses(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function EdgeFeaturesValid(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function esriTestFieldsPerso_transfer(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ET_Text_Abfrage(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function existeFeatureClassInput(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ExistExtProp(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ExistingFileorClass_Method(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' Returns True for a class that exists but holds no features, since ew counts nothing.
    ''' </summary>
    Public Function FCHasFeatures(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function featClassExists(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function GetFieldsAvailableDesPoint(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function getInputSchemaName(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function GetWorkspaceName(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>SnapPolygonsWizard's check: ew, then both classes in one spatial reference (on a mismatch the tools' message 153277).</summary>
    Public Function HaveSameSpatialReference(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        ' ew runs first, so a message about a missing class takes precedence over a reference
        ' mismatch.
        If Not ew(inClass, message, otherClass) Then Return False
        ' A one-class call always passes at this point. Otherwise both IGeoDataset references go
        ' to NativeMethods.IsSameSpatialReference.
        If otherClass Is Nothing OrElse NativeMethods.IsSameSpatialReference(CType(inClass, IGeoDataset).SpatialReference, CType(otherClass, IGeoDataset).SpatialReference) Then Return True
        ' On a mismatch, message is replaced with resource string 153277, overwriting any earlier
        ' text.
        message = ResourceLoader.GetString(153277)
        Return False
    End Function
    ''' <summary>
    ''' No intersection is computed; the result is ew's existence check.
    ''' </summary>
    Public Function IntersectFC(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' The spatial reference is not inspected; only existence is checked.
    ''' </summary>
    Public Function isGeographicCoordinate(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' No edit session or workspace type is tested beyond what ew does.
    ''' </summary>
    Public Function IsValidEditWorkspace(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function JoinFC_CheckAbilityToModifyTheStructure(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function PathFeatureclass(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidaSincronizada(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateCompatString(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateFeatureClass(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateFields(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateFiledGeometryMultipatch(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateInput(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateInputClasses(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateInputs(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    Public Function ValidateName(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
    ''' <summary>
    ''' Fields are not inspected; the answer is ew's existence check alone.
    ''' </summary>
    Public Function ValidFields(ByVal inClass As IFeatureClass, ByRef message As String, ByVal otherClass As IFeatureClass) As Boolean
        Return ew(inClass, message, otherClass)
    End Function
#End Region

End Module
End Namespace
