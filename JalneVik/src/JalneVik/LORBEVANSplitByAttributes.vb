' Exposes App.BufferBuilder.SplitByAttributes as a geoprocessing tool with four parameters: an
' input feature layer, a workspace, a field from that layer, and an optional string. ParameterInfo
' builds the parameter definitions. Validate caches them in pArr and runs the framework's standard
' checks against them. Execute reads the runtime values, runs two gate checks, and calls
' SplitByAttributes while a status dialog is shown. Validate and Execute both address parameters
' by position 0 to 3, so reordering ParameterInfo changes what each index means in both methods.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework

Namespace JalneVik
''' <summary>
''' Implements both IGPFunction and IGPToolBackground; only CanRunInBackground belongs to the
''' latter.
''' </summary>
Public Class LORBEVANSplitByAttributes
   Implements IGPFunction, IGPToolBackground

   ''' <summary>
   ''' Shared scratch slot that Validate and Execute both overwrite with each parameter value they
   ''' unpack, so after any call it holds the last value read, not a stable setting.
   ''' </summary>
   Private pValue As IGPValue
   ''' <summary>
   ''' Validate fills this once with the definitions from ParameterInfo. Execute reads the runtime
   ''' values from its own local array, so after Execute it still holds those definitions.
   ''' </summary>
   Private pArr As IArray
   Private pGPUtil As IGPUtilities

   Public Sub New()
      ' Created once per instance and reused by Validate and Execute for unpacking, existence
      ' checks, internal validation and layer decoding.
      pGPUtil = New GPUtilities
   End Sub

#Region "IGPFunction Interface Implementations..."

   ''' <summary>
   ''' The setter ignores its argument, so assigning this property has no effect, and each read
   ''' defers to App.NativeMethods.CanRunInBackground.
   ''' </summary>
   Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
      Get
         Return App.NativeMethods.CanRunInBackground()
      End Get
      Set(ByVal Value As Boolean)
      End Set
   End Property

   Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
      Get
         Return App.ResourceLoader.ane(14581)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
      Get
         Return App.NameFactory.GetFunctionName(22)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
      Get
         Return 1123
      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
      Get
         ' Built by appending a resource string to the running application's directory path, so
         ' the help file is found relative to that directory.
         Return App.AppServices.ApplicationInstance.Info.DirectoryPath + App.ResourceLoader.ane(127195)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
      Get
         Return App.ResourceLoader.ane(177583)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
      Get
         Return App.ResourceLoader.ane(2817)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
      Get
         ' Returning Nothing leaves the geoprocessing framework to use its default tool dialog.
         Return (Nothing)
      End Get
   End Property

   Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
      Return (Nothing)
   End Function

   Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
      Return App.KeyTable.ff()
   End Function

   Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
      Get
         ' A fresh array of four new parameter objects is built on every read; only Validate keeps
         ' one, in pArr.
         Dim pUID As UID = New UIDClass
         Try

            pUID.Value = App.ResourceLoader.ane(152444)

            Dim pParamArr As IArray = New ArrayClass

            ' Index 0: the required input feature layer, which Execute decodes into a feature
            ' class.
            Dim pRevGPParam As IGPParameterEdit = New GPParameterClass

            pRevGPParam.DataType = New GPFeatureLayerType
            pRevGPParam.Value = New GPFeatureLayer

            pRevGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pRevGPParam.DisplayName = App.ResourceLoader.ane(153949)
            pRevGPParam.Name = App.ResourceLoader.ane(153976)
            pRevGPParam.Enabled = True

            pRevGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pParamArr.Add(pRevGPParam)

            pRevGPParam = New GPParameterClass

            ' Index 1: a required workspace, which Execute reads only as text.
            pRevGPParam.DataType = New DEWorkspaceType
            pRevGPParam.Value = New DEWorkspace

            pRevGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pRevGPParam.DisplayName = App.ResourceLoader.ane(160156)
            pRevGPParam.Enabled = True
            pRevGPParam.Name = App.ResourceLoader.ane(160189)
            pRevGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pParamArr.Add(pRevGPParam)

            pRevGPParam = New GPParameterClass

            pRevGPParam.DataType = New FieldType

            ' Restricts the field picker to short and long integers, single and double floats, and
            ' strings, so other field types on the layer are not offered.
            Dim pFieldDom As IGPFieldDomain = New GPFieldDomain
            pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
            pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
            pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
            pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
            pFieldDom.AddType(esriFieldType.esriFieldTypeString)
            pRevGPParam.Domain = pFieldDom

            pRevGPParam.Value = New [Field]

            pRevGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pRevGPParam.DisplayName = App.ResourceLoader.ane(177636)
            pRevGPParam.Enabled = True
            ' The dependency uses the same resource key as the Name of parameter 0, so the field
            ' list is filled from the chosen input layer; changing either key alone breaks that
            ' link.
            pRevGPParam.AddDependency(App.ResourceLoader.ane(153976))
            pRevGPParam.Name = App.ResourceLoader.ane(177657)
            pRevGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            ' Attaches the UID built at the top, whose value comes from a resource string, as the
            ' control for this field parameter.
            pRevGPParam.ControlCLSID = pUID
            pParamArr.Add(pRevGPParam)

            pRevGPParam = New GPParameterClass

            pRevGPParam.DataType = New GPStringType
            pRevGPParam.Value = New GPString

            pRevGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pRevGPParam.DisplayName = App.ResourceLoader.ane(177678)
            pRevGPParam.Enabled = True
            pRevGPParam.Name = App.ResourceLoader.ane(177691)
            ' Index 3 is optional, so Execute may read an empty value here and still pass its text
            ' on.
            pRevGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
            pParamArr.Add(pRevGPParam)

            Return pParamArr

         Catch

            ' Any failure returns Nothing rather than a partial array; Validate then leaves pArr
            ' as Nothing, reports the resulting exception through its Catch, and tries
            ' ParameterInfo again on its next call.
            Return (Nothing)
         End Try
      End Get
   End Property

   Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
   ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

      Dim iFeatClass As IFeatureClass = (Nothing)
      Dim pRetMsgs As IGPMessages = New GPMessages

      Try

         App.NativeMethods.hu()

         ' Definitions are built once and reused on later Validate calls.
         If (pArr Is Nothing) Then
            pArr = IGPFunction_ParameterInfo
         End If

         ' The framework checks types and required values and returns one message per parameter,
         ' which the loop reads back by the same index.
         pRetMsgs = pGPUtil.InternalValidate(pArr, paramvalues, updateValues, True, envMgr)

         Dim iCnt As Integer

         For iCnt = 0 To pArr.Count - 1

            Dim pParam As IGPParameter = pArr.Element(iCnt)
            Dim pOuterVal As IGPParameter = paramvalues.Element(iCnt)
            Dim pParamVal As IGPMessage

            ' Every element is unpacked here, while Execute unpacks only values that are
            ' IGPVariable.
            pValue = pGPUtil.UnpackGPValue(pOuterVal)

            pParamVal = pRetMsgs.GetMessage(iCnt)

            ' Empty values skip the per-index handling below.
            If (pValue.IsEmpty = False) Then

               ' Input layer parameter
               If (iCnt = 0) Then

                  ' Checking to see if it exists
                  If (pGPUtil.Exists(pValue) = True) Then
                     Dim iStr As String = pValue.GetAsText()
                     If iStr.Contains(App.ResourceLoader.ane(53818)) = True Then
                        iStr = App.PathNormalizer.Normalize(iStr)
                     End If
                  End If

               ElseIf (iCnt = 1) Then
                  Dim iStr As String = pValue.GetAsText()
                  If iStr.Contains(App.ResourceLoader.ane(53818)) = True Then
                     iStr = App.PathNormalizer.Normalize(iStr)
                  End If

               ElseIf (iCnt = 2) Then

               ElseIf (iCnt = 3) Then

               End If

            End If
         Next iCnt

         Return pRetMsgs
      Catch

         ' An exception becomes an error message with its description wrapped between two resource
         ' strings, so Validate returns messages instead of throwing.
         pRetMsgs.AddError(2, App.ResourceLoader.ane(153516) & Err.Description & App.ResourceLoader.ane(153523))
         Return pRetMsgs
      End Try
   End Function

   Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

      Dim iFeatClss As IFeatureClass = (Nothing)
      Dim bStatusShown As Boolean = False

      Try

         Dim pArr As IArray = paramvalues

         Dim pParam As IGPParameter = pArr.Element(0)
         Me.pValue = pParam.Value

         If (TypeOf (Me.pValue) Is IGPVariable) Then
            Me.pValue = pGPUtil.UnpackGPValue(Me.pValue)
         End If

         ' iFeatClss is filled through the by-reference argument from the layer value.
         pGPUtil.DecodeFeatureLayer(pValue, iFeatClss, Nothing)
         ' Index 1, the workspace; its text form becomes the second argument to SplitByAttributes.
         pParam = pArr.Element(1)
         Me.pValue = pParam.Value

         If (TypeOf (Me.pValue) Is IGPVariable) Then
            Me.pValue = pGPUtil.UnpackGPValue(Me.pValue)
         End If
         '
         '-----------------------------------------------------------------
         '
         ' Reading in all the tool paramters....
         '
         '-----------------------------------------------------------------
         '
         Dim iDeleteSingleColumn As String = pValue.GetAsText()

         pParam = pArr.Element(2)
         pValue = pParam.Value

         If (TypeOf (Me.pValue) Is IGPVariable) Then
            Me.pValue = pGPUtil.UnpackGPValue(Me.pValue)
         End If

         ' Index 2 holds the field chosen from the input layer, read as its name.
         Dim iSplitFieldName As String = pValue.GetAsText()
         pParam = pArr.Element(3)
         pValue = pParam.Value

         If (TypeOf (Me.pValue) Is IGPVariable) Then
            Me.pValue = pGPUtil.UnpackGPValue(Me.pValue)
         End If

         ' Taken from the optional index 3 parameter.
         Dim iPrefix As String = pValue.GetAsText()

         ' Check Extension
         If 2 * App.LookupTables.Offsets(5) + App.LookupTables.Offsets(2) + App.LookupTables.Offsets(9) <> 10 Then
            Call App.NativeMethods.ht(App.ResourceLoader.ane(148))
            Exit Sub
         End If

         ' As with the check above, a failure here exits before the status dialog opens, so
         ' bStatusShown stays False and nothing is added to message.
         If App.KeyTable.gb(App.KeyTable.fd()) = False Then
            Call App.NativeMethods.ht(App.ResourceLoader.ane(148))
            Exit Sub
         End If

         Dim iMsgHead As String = App.ResourceLoader.ane(155425)
         ' Reuses the tool's display name as the title of every status dialog in this run.
         Dim iProcessName As String = IGPFunction_DisplayName

         App.DialogHelper.ShowMessage(App.ResourceLoader.ane(155480), iProcessName, True)
         ' Set only after the dialog has opened, so the Catch closes the dialog only when this
         ' point was reached.
         bStatusShown = True

         Dim bResults As Boolean = False

         ' Argument order differs from parameter order: the index 3 value is passed before the
         ' index 2 field name, and False and Nothing are fixed for this tool.
         bResults = App.BufferBuilder.SplitByAttributes(iFeatClss, iDeleteSingleColumn, iPrefix, _
         iSplitFieldName, False, (Nothing))

         If bResults = False Then
            ' A False result adds an error built from resource text, the display name and
            ' iMsgHead, and shows a failure status, but the run still ends without throwing.
            message.AddError(2, App.ResourceLoader.ane(153836) & iProcessName & iMsgHead)
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54021), iProcessName, True)

         Else
            App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54127), iProcessName, True)
         End If

         ' Runs after success or failure; the Catch makes the same call after an exception.
         App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)

      Catch

         ' Any exception after reading begins is reported as an error with its description
         ' appended to a resource prefix.
         message.AddError(2, App.ResourceLoader.ane(177704) & Err.Description)
         If bStatusShown Then App.DialogHelper.ShowMessage(App.ResourceLoader.ane(54036), "", False)
      End Try
   End Sub

#End Region

End Class
End Namespace
