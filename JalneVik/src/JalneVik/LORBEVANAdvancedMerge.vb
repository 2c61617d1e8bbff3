' Defines a geoprocessing tool whose run passes two polygon feature classes, an output path, a
' numeric radius and a mode code to FeatureMerger.mDoAdvancedMerge. ParameterInfo declares five
' parameters in a fixed order: input layer, destination layer, output feature class, a coded
' string choice and a radius. Validate checks them and fills the radius default from the input
' layer. It also compares the two layers' coordinate systems and writes a derived polygon schema
' into the output parameter. Execute reads the same positions, checks out a licence, removes an
' allowed existing output and runs the merge between DialogHelper calls. Both methods index
' parameters by position and share m_valueTable as scratch.
Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports ESRI.ArcGIS.AnalysisTools

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem

Imports Microsoft.VisualBasic

Imports App

Namespace JalneVik
Public Class LORBEVANAdvancedMerge
Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch slot overwritten for each parameter examined in Validate and Execute, so it should
    ''' not be read expecting an earlier parameter's value.
    ''' </summary>
    Private m_valueTable As IGPValue
    ''' <summary>
    ''' Validate fills this with the parameter definitions. Execute reads the runtime values from a
    ''' local array and leaves this one as it is.
    ''' </summary>
    Private m_paramvalues_Renamed As IArray

    ''' <summary>
    ''' Shared helper behind every unpack, pack, decode, existence check, delete and base validation
    ''' in both methods.
    ''' </summary>
    Private m_gp As GPUtilities

    Public Sub New()
        m_gp = New GPUtilities
    End Sub

    ''' <summary>
    ''' The setter discards its value, so the flag is decided by NativeMethods.IsBackgroundEnabled
    ''' each time it is read.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundEnabled()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#Region "IGPFunction Members"

    ''' <summary>
    ''' Execute also reuses this text as the title passed to the DialogHelper calls.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(21591)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.mLorbeVanTools(54), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 1000
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' No separator is inserted between the application directory and the resource text.
            Return My.Application.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(181093)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ResourceLoader.GetString(3741)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Execute separately checks out a licence through KeyTable before deleting or creating
    ''' anything.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return KeyTable.LORBEVANLicense()
    End Function

    ''' <summary>
    ''' Builds a new five-element array on every read: 0 input polygon layer, 1 destination polygon
    ''' layer, 2 output feature class, 3 required string limited to four coded values, 4 required
    ''' double. Validate and Execute address parameters by these positions, so reordering here
    ''' breaks both. Any exception yields Nothing rather than a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try

                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Input FeatureClass Layer
                Dim InLayer As IGPParameterEdit = New GPParameter
                ' The domain limits the layer to polygon geometry; the destination layer below
                ' gets its own domain instance rather than sharing this one.
                Dim pFeatureClassDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFeatureClassDomain1.AddType(esriGeometryType.esriGeometryPolygon)
                InLayer.DataType = New GPFeatureLayerType
                InLayer.Domain = pFeatureClassDomain1
                InLayer.Value = New GPFeatureLayer
                InLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InLayer.DisplayName = ResourceLoader.GetString(153949)
                InLayer.Name = ResourceLoader.GetString(153976)
                InLayer.Enabled = True
                InLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(InLayer)

                'input destination layer
                InLayer = New GPParameter
                pFeatureClassDomain1 = New GPFeatureClassDomain
                pFeatureClassDomain1.AddType(esriGeometryType.esriGeometryPolygon)
                InLayer.DataType = New GPFeatureLayerType
                InLayer.Domain = pFeatureClassDomain1
                InLayer.Value = New GPFeatureLayer
                InLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InLayer.DisplayName = ResourceLoader.GetString(176974)
                InLayer.Enabled = True
                InLayer.Name = ResourceLoader.GetString(177001)
                InLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(InLayer)

                'output fc
                InLayer = New GPParameter
                ' No geometry domain is set on the output; Validate later stamps polygon shape
                ' type and the derived fields onto its value.
                InLayer.DataType = New DEFeatureClassType
                InLayer.Value = New DEFeatureClass
                InLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                InLayer.DisplayName = ResourceLoader.GetString(154003)
                InLayer.Name = ResourceLoader.GetString(154044)
                InLayer.Enabled = True
                InLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(InLayer)

                InLayer = New GPParameter
                InLayer.DataType = New GPStringType
                InLayer.Value = New GPString
                InLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InLayer.DisplayName = ResourceLoader.GetString(181138)
                InLayer.Enabled = True
                InLayer.Name = ResourceLoader.GetString(181167)
                InLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each coded value uses the same resource text as both code and name, so the
                ' stored value is exactly what the user picks.
                Dim pDomain As IGPCodedValueDomain = New GPCodedValueDomain
                pDomain.AddStringCode(ResourceLoader.GetString(12236), ResourceLoader.GetString(12236))
                pDomain.AddStringCode(ResourceLoader.GetString(57844), ResourceLoader.GetString(57844))
                pDomain.AddStringCode(ResourceLoader.GetString(57851), ResourceLoader.GetString(57851))
                pDomain.AddStringCode(ResourceLoader.GetString(57868), ResourceLoader.GetString(57868))

                InLayer.Domain = pDomain
                pArray.Add(InLayer)

                ' No default value is given here; Validate seeds it from the input layer while the
                ' user has not edited it.
                InLayer = New GPParameter
                InLayer.DataType = New GPDoubleType
                InLayer.Value = New GPDouble
                InLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InLayer.DisplayName = ResourceLoader.GetString(175764)
                InLayer.Enabled = True
                InLayer.Name = ResourceLoader.GetString(175795)
                InLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(InLayer)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's validation first, then walks every parameter against the cached
    ''' definitions. Order matters: index 0 sets pFC and SearchVal, which indexes 1 and 4 use later
    ''' in the same pass. Any exception becomes a single error carrying Err.Description instead of
    ''' propagating.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
              ByVal envMgr As IGPEnvironmentManager) As IGPMessages _
              Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Try
            NativeMethods.EnsureLoaded()
            Dim pFC As IFeatureClass = Nothing
            Dim pMessage As IGPMessage
            Dim pGPParam As IGPParameter = Nothing
            Dim pParam As IGPParameter
            Dim pDEFeatureClass As IFeatureClass = Nothing
            Dim SearchVal As Double

            If m_paramvalues_Renamed Is Nothing Then
                m_paramvalues_Renamed = ParameterInfo
            End If

            ' The base validation yields one message per parameter, which the loop replaces by
            ' index.
            pMessages = m_gp.InternalValidate(m_paramvalues_Renamed, paramvalues, updateValues, True, envMgr)

        For i As Integer = 0 To m_paramvalues_Renamed.Count - 1
            pParam = m_paramvalues_Renamed.Element(i)
            Dim pVRParam As IGPParameter = paramvalues.Element(i)
            m_valueTable = m_gp.UnpackGPValue(pVRParam)
            pMessage = pMessages.GetMessage(i)
            ' Empty values skip all custom checks. An unset input leaves pFC as Nothing and
            ' SearchVal as 0, which disables the coordinate comparison and the relative radius
            ' warnings.
            If Not m_valueTable.IsEmpty() Then
                If i = 0 Then
                    If m_gp.Exists(m_valueTable) Then
                        Dim sName As String = m_valueTable.GetAsText()
                        'remove any quotes
                        If sName.Contains(ResourceLoader.GetString(53818)) Then sName = PathNormalizer.mRemoveQuotes(sName)
                        'decode input
                        m_gp.DecodeFeatureLayer(m_valueTable, pFC, Nothing)

                        ' SearchVal comes from the input feature class via NativeMethods and is
                        ' the reference for both the radius default and the radius warnings.
                        SearchVal = NativeMethods.mLinearUnit(pFC)

                        pGPParam = paramvalues.Element(4)
                        ' The radius is seeded only while the user has not altered it, so a typed
                        ' value is never replaced. Validation is then rerun so the messages
                        ' reflect the seeded value.
                        If pGPParam.Altered = False Then
                            Dim pGPVal As IGPValue = m_gp.UnpackGPValue(pGPParam)

                            pMessage = pGPVal.SetAsText((SearchVal.ToString(ResourceLoader.GetString(176148))))
                            m_gp.PackGPValue(pGPVal, pGPParam)
                            pMessages = m_gp.InternalValidate(m_paramvalues_Renamed, paramvalues, updateValues, True, envMgr)
                        End If
                    End If
                ElseIf i = 1 Then
                    If m_gp.Exists(m_valueTable) Then
                        Dim sName As String = m_valueTable.GetAsText()
                        'remove any quotes
                        If sName.Contains(ResourceLoader.GetString(53818)) Then sName = PathNormalizer.mRemoveQuotes(sName)
                        'decode input
                        m_gp.DecodeFeatureLayer(m_valueTable, pDEFeatureClass, Nothing)
                        'check for same coord system
                        If Not pFC Is Nothing Then
                            Dim pGeoData1 As IGeoDataset
                            Dim pGeoDataDenom As IGeoDataset
                            Dim pSpRef1 As ISpatialReference
                            Dim pSpRefDenom As ISpatialReference
                            ' Runs only when the input at index 0 existed earlier in this pass; a
                            ' spatial reference mismatch turns the destination's message into an
                            ' error.
                            pGeoData1 = pFC
                            pSpRef1 = pGeoData1.SpatialReference
                            pGeoDataDenom = pDEFeatureClass
                            pSpRefDenom = pGeoDataDenom.SpatialReference

                            If Not NativeMethods.mCompareCoordinateSystem(pSpRef1, pSpRefDenom) Then
                                pMessages.ReplaceError(i, 2, ResourceLoader.GetString(153277))
                            End If
                        End If
                    End If
                ElseIf i = 2 Then
                    ' Runs even when the output does not exist yet, because the output is
                    ' described before it is created.
                    Dim sName1 As String = m_valueTable.GetAsText()
                    'remove any quotes
                    If sName1.Contains(ResourceLoader.GetString(53818)) Then sName1 = PathNormalizer.mRemoveQuotes(sName1)
                    ' The file name picks how output fields are built. One name adds fields to the
                    ' input schema, and two others copy it. Any other name is an error that ends
                    ' validation at once, skipping the remaining parameters.
                    Dim filename As String = FieldHelper.mGetFileName(sName1)
                    If filename <> String.Empty Then
                        Dim pVRPar As IGPParameter = paramvalues.Element(0)
                        Dim pValueTab As IGPValue = m_gp.UnpackGPValue(pVRPar)

                        ' The output schema comes from the input layer's fields, not the
                        ' destination's. If the input cannot be decoded, validation moves on
                        ' without describing the output.
                        Dim dendataset As IDETable = m_gp.DecodeDETable(pValueTab)
                        If dendataset Is Nothing Then Continue For
                        Dim FC As IDEFeatureClass = dendataset
                        Dim pFields1 As IFieldsEdit = dendataset.Fields
                        ' Field edits for the output are made on a clone, leaving the input
                        ' dataset's field collection as it is.
                        Dim IClone1 As ESRI.ArcGIS.esriSystem.IClone = pFields1
                        Dim pFieldsOut As IFieldsEdit = IClone1.Clone()
                        Dim pFldsOut As IFields = Nothing
                        Select Case filename
                            Case ResourceLoader.GetString(62093)
                                pFldsOut = FieldHelper.mAddFieldToSchema(CType(pFieldsOut, IFields), Nothing)
                            Case ResourceLoader.GetString(66182), ResourceLoader.GetString(62112)
                                Dim IsReplace As Boolean = True
                                ' If mIs2NameParameter returns true and IsReplace ends up False,
                                ' the output is rejected and parameters 3 and 4 go unchecked.
                                If FieldHelper.mIs2NameParameter(sName1, IsReplace) Then
                                    If Not IsReplace Then
                                        pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceLoader.GetString(155214))
                                        Return pMessages
                                    End If
                                End If
                                pFldsOut = FieldHelper.mCopySchema(CType(pFieldsOut, IFields))
                            Case Else
                                pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceLoader.GetString(155366))
                                Return pMessages
                        End Select

                        ' When the helper returns Nothing, the cloned input fields are used
                        ' unchanged.
                        If Not pFldsOut Is Nothing Then pFieldsOut = pFldsOut
                        'fill in missing fields

                        Dim idx As Long = pFieldsOut.FindField(ResourceLoader.GetString(64580))
                        ' FindField gives -1 when the field is absent, in which case an integer
                        ' field with that name is appended to the described output.
                        If idx = -1 Then
                            Dim fieldEd As IFieldEdit
                            fieldEd = New Field
                            fieldEd.Name = ResourceLoader.GetString(64580)
                            fieldEd.Type = esriFieldType.esriFieldTypeInteger
                            pFieldsOut.AddField(fieldEd)

                        End If
                        ' The output parameter's own value is cloned, set to polygon shape type,
                        ' given the derived fields and packed back, so its schema is known before
                        ' Execute runs.
                        Dim pFieldsClonemain As ESRI.ArcGIS.esriSystem.IClone = m_valueTable
                        Dim pOutValue As IGPValue = pFieldsClonemain.Clone()
                        Dim pOutPFC As IDEFeatureClass = pOutValue
                        pOutPFC.ShapeType = esriGeometryType.esriGeometryPolygon
                        dendataset = pOutPFC
                        dendataset.Fields = pFieldsOut
                        pOutValue = dendataset
                        m_gp.PackGPValue(pOutValue, pVRParam)


                    End If

                ElseIf i = 3 Then

                ElseIf i = 4 Then   'search radius
                    ' GetAsText returns text that VB converts to a number for each comparison;
                    ' non-numeric text throws and is reported by the Catch. Negative radii are
                    ' errors and zero is a warning.
                    If m_valueTable.GetAsText() < 0 Then
                        pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceLoader.GetString(153445))
                    ElseIf m_valueTable.GetAsText() = 0 Then
                        pMessages.ReplaceWarning(i, ResourceLoader.GetString(176155))

                    ElseIf m_valueTable.GetAsText() > SearchVal * 100000 And SearchVal <> 0 Then
                        pMessages.ReplaceWarning(i, ResourceLoader.GetString(176282))

                    ElseIf m_valueTable.GetAsText() < SearchVal / 100 And SearchVal <> 0 Then
                        pMessages.ReplaceWarning(i, ResourceLoader.GetString(176444))

                    ElseIf m_valueTable.GetAsText() > SearchVal * 1000 And SearchVal <> 0 Then
                        pMessages.ReplaceWarning(i, ResourceLoader.GetString(176602))
                    End If
                End If
            End If
        Next
            Return pMessages
        Catch
            pMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads all five parameters by position, unpacking toolbox variables. It stops early on an
    ''' existing output without overwrite, a failed table check or a failed licence checkout, all
    ''' before anything is deleted. bProgressOpen records whether the first DialogHelper call was
    ''' made, so the Catch repeats the 54036 call only then.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bProgressOpen As Boolean = False
        Try
            'replace input paramvalues with the one now holding variables
            Dim m_paramvalues_Renamed As IArray = paramvalues
            Dim pVRPar As IGPParameter = m_paramvalues_Renamed.Element(0)
            m_valueTable = pVRPar.Value
            If TypeOf m_valueTable Is IGPVariable Then   ' If it came from the toolbox, then is an IGPVariable
                m_valueTable = m_gp.UnpackGPValue(m_valueTable)
            End If
            Dim pFC1 As IFeatureClass = Nothing
            Dim pFC2 As IFeatureClass = Nothing

            m_gp.DecodeFeatureLayer(m_valueTable, pFC1, Nothing)
            pVRPar = m_paramvalues_Renamed.Element(1)
            m_valueTable = pVRPar.Value
            If TypeOf m_valueTable Is IGPVariable Then   ' If it came from the toolbox, then is an IGPVariable
                m_valueTable = m_gp.UnpackGPValue(m_valueTable)
            End If
            m_gp.DecodeFeatureLayer(m_valueTable, pFC2, Nothing)

            pVRPar = m_paramvalues_Renamed.Element(2)
            m_valueTable = pVRPar.Value
            If TypeOf m_valueTable Is IGPVariable Then   ' If it came from the toolbox, then is an IGPVariable
                m_valueTable = m_gp.UnpackGPValue(m_valueTable)
            End If
            Dim pNewDEFC As String = m_valueTable.GetAsText()
            ' The environment manager is read as geoprocessor settings to consult the
            ' overwrite-output flag.
            Dim pGEO As IGeoProcessorSettings = envMgr
            Dim sMethod As String
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only remembered here, and deletion waits until the table and
            ' licence checks pass. Without overwrite permission, an error is added and nothing is
            ' touched.
            If m_gp.Exists(m_valueTable) Then
                If pGEO.OverwriteOutput = True Then
                    pOutVal = m_valueTable

                Else
                    message.AddError(2, pNewDEFC & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If
            pVRPar = m_paramvalues_Renamed.Element(3)
            m_valueTable = pVRPar.Value
            If TypeOf m_valueTable Is IGPVariable Then   ' If it came from the toolbox, then is an IGPVariable
                m_valueTable = m_gp.UnpackGPValue(m_valueTable)
            End If
            sMethod = m_valueTable.GetAsText

            pVRPar = m_paramvalues_Renamed.Element(4)
            m_valueTable = pVRPar.Value
            If TypeOf m_valueTable Is IGPVariable Then   ' If it came from the toolbox, then is an IGPVariable
                m_valueTable = m_gp.UnpackGPValue(m_valueTable)
            End If
            ' The radius text is converted implicitly to Double; unconvertible text throws and
            ' ends in the Catch.
            Dim SearchRad As Double = m_valueTable.GetAsText()

            Dim flddata As Short
            ' The choice is uppercased, then each of four resource strings maps to -1, 0, 1 or 2.
            ' A value matching none leaves flddata at its default of 0, the same as the second
            ' choice.
            Dim method As String = UCase(sMethod)
            If method = ResourceLoader.GetString(56406) Then
                flddata = -1
            ElseIf method = ResourceLoader.GetString(57940) Then
                flddata = 0
            ElseIf method = ResourceLoader.GetString(57947) Then
                flddata = 1
            ElseIf method = ResourceLoader.GetString(57964) Then
                flddata = 2
            End If

            ' A fixed-sum check over LookupTables entries. If it fails, an error is shown and the
            ' tool stops before licence checkout or deletion.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' The licence is checked out before the existing output is deleted.
            If KeyTable.CheckOutLicense(KeyTable.GetProductCode()) = False Then
                NativeMethods.ShowErrorMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Non-Nothing only when the output existed and overwriting was allowed; a warning is
            ' logged before the delete.
            If pOutVal IsNot Nothing Then
                message.AddWarning(pNewDEFC & ResourceLoader.GetString(153542))
                m_gp.Delete(pOutVal)
            End If

            Dim pNewFC As IFeatureClass

            Dim sMessageEnd As String = ResourceLoader.GetString(155425)
            Dim sDialogName As String = DisplayName

            Dim sWizardLabel As String = ResourceLoader.GetString(155480)
            Dim bLoadInDialog As Boolean = True
            Dim sHelpItem As String

            Dim bIsSuccess As Boolean = DialogHelper.mShowWizardHelp(sWizardLabel, sDialogName, bLoadInDialog)
            bProgressOpen = True

            ' The merge gets the output path as text, plus the radius from parameter 4 and the
            ' mode code from parameter 3; a Nothing result is treated as failure.
            pNewFC = FeatureMerger.mDoAdvancedMerge(pFC1, pFC2, pNewDEFC, SearchRad, flddata)
            ' On failure an error is added and the 54021 dialog is shown under the tool title. The
            ' same 54036 call as on success is then made before returning.
            If pNewFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sDialogName & sMessageEnd)
                sWizardLabel = ResourceLoader.GetString(54021)
                bLoadInDialog = True
                DialogHelper.mShowWizardHelp(sWizardLabel, sDialogName, bLoadInDialog)

                sWizardLabel = ResourceLoader.GetString(54036)
                sHelpItem = ""
                bLoadInDialog = False
                DialogHelper.mShowWizardHelp(sWizardLabel, sHelpItem, bLoadInDialog)

                Exit Sub
            End If

            ' On success the 54127 dialog is shown under the tool title, followed by the 54036
            ' call with empty text and False.
            sHelpItem = ResourceLoader.GetString(54127)
            bLoadInDialog = True
            bIsSuccess = DialogHelper.mShowWizardHelp(sHelpItem, sDialogName, bLoadInDialog)

            sHelpItem = ResourceLoader.GetString(54036)
            sWizardLabel = ""
            bLoadInDialog = False
            bIsSuccess = DialogHelper.mShowWizardHelp(sHelpItem, sWizardLabel, bLoadInDialog)

        Catch
            ' Any exception, including a failed numeric conversion, adds one error with the
            ' exception description.
            message.AddError(2, ResourceLoader.GetString(181196) & Err.Description)
            If bProgressOpen Then DialogHelper.mShowWizardHelp(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
