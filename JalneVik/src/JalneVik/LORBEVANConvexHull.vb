' Defines a geoprocessing tool that reads an input feature layer and writes an output feature
' class, which is produced by BufferBuilder.sCreateConvexHullTempFClass. The framework first reads
' ParameterInfo to get two required parameters. It calls Validate repeatedly, and Validate derives
' the output schema: it takes the input's fields, adapts them through FieldHelper for the kind of
' output location, forces polygon geometry and packs the result into the output parameter. Execute
' decodes the input and resolves the output. It then applies the overwrite setting and two license
' gates, deletes any existing output, and creates the new output while reporting progress through
' DialogHelper. Both methods reuse the pInputGPVal field and the shared GPUtilities instance.
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports System.Text
Imports System.IO
Imports App


Namespace JalneVik
    ''' <summary>
    ''' Every member is a Private explicit interface implementation, so it can be reached only
    ''' through IGPFunction or IGPToolBackground references.
    ''' </summary>
    Public Class LORBEVANConvexHull
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction, ESRI.ArcGIS.Geoprocessing.IGPToolBackground
#Region "Property As Boolean Implements IGPToolBackground.CanRunInBackground"
        '+++++ 10/24/2022
        Public Property CanRunInBackground As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                ' The value comes from NativeMethods.m_CanRunInBackground on each read; the setter
                ' is empty, so assigning a value has no effect on what the getter returns.
                Return NativeMethods.m_CanRunInBackground()
            End Get
            Set(value As Boolean)

            End Set
        End Property
#End Region

#Region "Private"
        ''' <summary>
        ''' Scratch value shared by both methods: Validate overwrites it for each parameter in its
        ''' loop, and Execute overwrites it first with the input and then with the output, so it
        ''' holds nothing meaningful between calls.
        ''' </summary>
        Private pInputGPVal As IGPValue
        ''' <summary>
        ''' Filled lazily on the first Validate call and reused afterwards; Execute declares a local
        ''' variable with the same name, so it never reads or changes this field.
        ''' </summary>
        Private m_ConvexHullParameterInfo As IArray
        ''' <summary>
        ''' One utilities object per tool instance, used for unpacking, decoding, existence checks,
        ''' deletion and packing values.
        ''' </summary>
        Private m_GPUtilities As IGPUtilities = New GPUtilitiesClass
#End Region

#Region "ReadOnly Property As String Implements IGPFunction.DisplayName"
        Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
            Get
                Return ResourceLoader.GetString(26008)
            End Get
        End Property
#End Region

#Region "ReadOnly Property As IName Implements IGPFunction.FullName"
        Private ReadOnly Property FullName As IName Implements IGPFunction.FullName
            Get
                Return CType(NameFactory.CreateFullName(69), IName)
            End Get
        End Property
#End Region

#Region "ReadOnly Property As Integer Implements IGPFunction.HelpContext"
        Private ReadOnly Property HelpContext As Integer Implements IGPFunction.HelpContext
            Get
                Return 1037
            End Get
        End Property
#End Region

#Region "ReadOnly Property As String Implements IGPFunction.HelpFile"
        Private ReadOnly Property HelpFile As String Implements IGPFunction.HelpFile
            Get
                ' The help path is the application directory joined directly to a resource string,
                ' with no separator added here.
                Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
            End Get
        End Property
#End Region

#Region "ReadOnly Property As String Implements IGPFunction.MetadataFile"
        Private ReadOnly Property MetadataFile As String Implements IGPFunction.MetadataFile
            Get
                Return ResourceLoader.GetString(155175)
            End Get
        End Property
#End Region

#Region "ReadOnly Property As String Implements IGPFunction.Name"
        Private ReadOnly Property Name As String Implements IGPFunction.Name
            Get
                Return ResourceLoader.GetString(4308)
            End Get
        End Property
#End Region

#Region "ReadOnly Property As UID Implements IGPFunction.DialogCLSID"
        Private ReadOnly Property DialogCLSID As UID Implements IGPFunction.DialogCLSID
            Get
                ' No custom dialog class is supplied for this tool.
                Return Nothing
            End Get
        End Property
#End Region

#Region "Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer"
        Private Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            ' No parameter gets a custom renderer.
            Return Nothing
        End Function
#End Region

#Region "Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed"
        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Whether the tool counts as licensed depends only on KeyTable.UnlockAdvancedETTools.
            Return KeyTable.UnlockAdvancedETTools()
        End Function
#End Region

#Region "ReadOnly Property As IArray Implements IGPFunction.ParameterInfo"
        ''' <summary>
        ''' A new array is built on every read, and its positions fix the indexes used elsewhere: 0
        ''' is the input feature layer, 1 the output feature class.
        ''' </summary>
        Private ReadOnly Property ParameterInfo As IArray Implements IGPFunction.ParameterInfo
            ' Create the parameter information for the  function. This includes what data types are accepted by 
            '  the function and whether or not the parameter is required.
            Get
                Dim dParams As IArray

                Try
                    dParams = New ArrayClass

                    ' 0 Input Feature Layer 
                    Dim pParamEdit As IGPParameterEdit = New GPParameterClass
                    pParamEdit.DataType = CType(New GPFeatureLayerTypeClass, IGPDataType)
                    ' The input parameter starts out with an empty feature layer value.
                    pParamEdit.Value = CType(New GPFeatureLayerClass, IGPValue)
                    pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParamEdit.DisplayName = ResourceLoader.GetString(153949)
                    pParamEdit.Name = ResourceLoader.GetString(153976)
                    pParamEdit.Enabled = True
                    pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    dParams.Add(pParamEdit)

                    ' 1 Output Feature Class
                    pParamEdit = New GPParameterClass
                    pParamEdit.DataType = CType(New DEFeatureClassTypeClass, IGPDataType)
                    ' This output value object is what Validate later clones to carry the derived
                    ' fields and polygon geometry.
                    pParamEdit.Value = CType(New DEFeatureClassClass, IGPValue)
                    pParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParamEdit.DisplayName = ResourceLoader.GetString(154003)
                    pParamEdit.Name = ResourceLoader.GetString(154044)
                    pParamEdit.Enabled = True
                    pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    dParams.Add(pParamEdit)

                    Return dParams
                Catch
                    ' Any exception while building the array yields Nothing instead of a partial
                    ' array; Validate would then fail on that array and end in its own Catch.
                    Return Nothing
                End Try
            End Get
        End Property
#End Region

#Region "Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate"
        ''' <summary>
        ''' Runs the standard checks first, then per-parameter logic that, for the output, replaces
        ''' its value with a description derived from the input's fields.
        ''' </summary>
        Private Function Validate(paramvalues As IArray, updateValues As Boolean, _
        envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            ' Called after returned messages from open and internalvalidate, error messages from internalValidate
            '  will overwrite those from open. 
            Dim pExistingFClass As IFeatureClass = Nothing

            ' This fresh collection is returned only if an exception occurs before
            ' InternalValidate supplies the real messages.
            Dim pGPMessages As IGPMessages = New GPMessagesClass

            Try
                ' Called first on every validation pass, before the parameter info is cached.
                NativeMethods.lInitProgArray()

                ' ParameterInfo is built once here and cached for the instance; Execute reads the
                ' actual parameter values from a local array. Both arrays must keep the
                ' same order, input at 0 and output at 1, because Validate indexes them in step.
                If m_ConvexHullParameterInfo Is Nothing Then m_ConvexHullParameterInfo = ParameterInfo

                Dim pGPMessage As IGPMessage

                ' The returned messages are read below with GetMessage(i) and ReplaceError(i,
                ' ...), using the same index as the parameter definitions.
                pGPMessages = m_GPUtilities.InternalValidate(m_ConvexHullParameterInfo, paramvalues, updateValues, True, envMgr)

                Dim pGPParam As IGPParameter
                Dim pGPParamValue As IGPParameter
                Dim pGPValue As IGPValue

                Dim i As Integer
                ' The loop counts the cached definitions but also indexes paramvalues by i, so
                ' paramvalues must hold at least as many elements.
                For i = 0 To m_ConvexHullParameterInfo.Count - 1
                    pGPParam = CType(m_ConvexHullParameterInfo.Element(i), IGPParameter)
                    pGPParamValue = CType(paramvalues.Element(i), IGPParameter)
                    pInputGPVal = m_GPUtilities.UnpackGPValue(pGPParamValue)

                    Dim sInputValue As String

                    pGPMessage = pGPMessages.GetMessage(i)

                    ' Empty values are skipped completely, so an empty output gets no derived
                    ' schema.
                    If Not pInputGPVal.IsEmpty Then
                        '0 Input Layer
                        If i = 0 Then
                            If m_GPUtilities.Exists(pInputGPVal) Then
                                sInputValue = pInputGPVal.GetAsText
                                '++++ 31.08.20205
                                If sInputValue.Contains(ResourceLoader.GetString(53818)) Then sInputValue = PathNormalizer.DeTachPath(sInputValue)
                            End If
                            '1 Output Feature Class
                        ElseIf i = 1 Then
                            Dim sOutLocation As String
                            Dim sOutName As String

                            '++ Get Output Information


                            sOutLocation = pInputGPVal.GetAsText
                            '++++ 31.08.20205
                            If sOutLocation.Contains(ResourceLoader.GetString(53818)) Then sOutLocation = PathNormalizer.DeTachPath(sOutLocation)

                            ' The classification of the output location picks the branch below; an
                            ' empty result leaves the output parameter untouched.
                            sOutName = FieldHelper.sGetOutPutName(sOutLocation)

                            If sOutName <> String.Empty Then
                                Dim pGPValue1 As IGPValue

                                ' The schema comes from the input at index 0, which is re-read
                                ' here because pInputGPVal now holds the output value.
                                Dim pGPParam1 As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                pGPValue1 = m_GPUtilities.UnpackGPValue(pGPParam1)

                                '++++ We are conserned with the fields in the Input Feature Class
                                '++++ Retrieve the Feature Class 
                                Dim pDEFCls As IDETable
                                pDEFCls = m_GPUtilities.DecodeDETable(pGPValue1)

                                ' If the input cannot be decoded, validation stops and returns the
                                ' messages collected so far.
                                If pDEFCls Is Nothing Then Return pGPMessages

                                Dim pDEFC As IDEFeatureClass
                                Dim pFields As IFieldsEdit
                                Dim pFieldsEd As IClone
                                Dim pFieldsClone As IFieldsEdit
                                Dim pClonePath As IClone
                                Dim pOutputFields As IFields
                                Dim pOutClone As IGPValue
                                Dim pOGPParam As IGPParameter
                                Dim pOutDEFC As IDEFeatureClass
                                Dim pOutDETable As IDETable
                                Dim pOutGPVal As IGPValue

                                pDEFC = CType(pDEFCls, IDEFeatureClass)
                                pFields = CType(pDEFCls.Fields, IFieldsEdit)
                                pFieldsEd = CType(pFields, IClone)
                                ' All field changes are made on a clone, so the input's own field
                                ' set stays as it is.
                                pFieldsClone = CType(pFieldsEd.Clone, IFieldsEdit)
                                pOutputFields = Nothing

                                ' The output kind has three outcomes: the first resource name
                                ' takes the table conversion; the second or third takes the shape
                                ' conversion after a describe check; any other name replaces the
                                ' output message with an error.
                                If sOutName = ResourceLoader.GetString(62093) Then
                                    pOutputFields = FieldHelper.sSchemaDifferencesInPathToTable(CType(pFieldsClone, IFields), Nothing)
                                ElseIf sOutName = ResourceLoader.GetString(66182) Or sOutName = ResourceLoader.GetString(62112) Then
                                    Dim bIsTable As Boolean

                                    ' The output is rejected only when the describe call returns
                                    ' True and leaves bIsTable False; if the call returns False,
                                    ' this True default lets the shape conversion go ahead.
                                    bIsTable = True
                                    '++++ Shape Files do not take ObjectID

                                    If FieldHelper.bGetFeatureClassDescribeProperty(sOutLocation, bIsTable) = True Then
                                        If Not bIsTable Then
                                            pGPMessages.ReplaceError(i, 2, pGPParam.DisplayName + ResourceLoader.GetString(155214))
                                            Return pGPMessages
                                        End If
                                    End If

                                    '++++ From Table To Shape File

                                    pOutputFields = FieldHelper.sSchemaDifferencesInPathToShape(CType(pFieldsClone, IFields))
                                Else
                                    pGPMessages.ReplaceError(i, 2, pGPParam.DisplayName + ResourceLoader.GetString(155366))
                                    Return pGPMessages
                                End If
                                ' If the conversion helper returns Nothing, the cloned input
                                ' fields are used unchanged.
                                If Not pOutputFields Is Nothing Then pFieldsClone = CType(pOutputFields, IFieldsEdit)
                                pClonePath = CType(pInputGPVal, IClone)
                                ' The output value is cloned and the changes are made on the
                                ' clone, which is then packed back.
                                pOutClone = CType(pClonePath.Clone, IGPValue)

                                pOutDEFC = CType(pOutClone, IDEFeatureClass)
                                ' The derived output is always declared as polygon, whatever the
                                ' input's geometry type is.
                                pOutDEFC.ShapeType = esriGeometryType.esriGeometryPolygon
                                pOutDETable = CType(pOutDEFC, IDETable)
                                pOutDETable.Fields = pFieldsClone
                                pOutGPVal = CType(pOutDETable, IGPValue)

                                ' Writes the derived description back into the output element of
                                ' paramvalues.
                                m_GPUtilities.PackGPValue(pOutGPVal, pGPParamValue)

                            End If
                        End If
                    End If

                Next i
                ' On normal completion the result is InternalValidate's messages plus any errors
                ' that replaced them.
                Validate = pGPMessages

            Catch
                ' Any exception adds a single error that wraps Err.Description to the messages
                ' gathered so far.
                pGPMessages.AddError(2, ResourceLoader.GetString(153516) + Err.Description + ResourceLoader.GetString(153523))
                Return pGPMessages
            End Try

        End Function
#End Region

#Region "Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements IGPFunction.Execute"
        ''' <summary>
        ''' Steps run in this order: decode the input, resolve the output, check for an existing
        ''' output, pass the license gates, delete the old output, then create the new one while
        ''' reporting progress.
        ''' </summary>
        Private Sub Execute(paramvalues As IArray, trackcancel As ITrackCancel, envMgr As IGPEnvironmentManager, _
        message As IGPMessages) Implements IGPFunction.Execute
            Dim pInputFClass As IFeatureClass = Nothing

            Dim bProgressOpen As Boolean = False
            Try
                ' A local array holds the actual parameter values. Later Validate calls on this
                ' instance still read the cached parameter info.
                Dim m_ConvexHullParameterInfo As IArray = paramvalues

                Dim pGPParam As IGPParameter
                pGPParam = CType(m_ConvexHullParameterInfo.Element(0), IGPParameter)
                pInputGPVal = pGPParam.Value

                If TypeOf pInputGPVal Is IGPVariable Then
                    ' Unpacks only when the value is a variable; other values are used as they
                    ' are.
                    pInputGPVal = m_GPUtilities.UnpackGPValue(pInputGPVal)

                End If

                Dim pQueryFilter As IQueryFilter = Nothing
                ' Fills pInputFClass by reference; that feature class is the source handed to the
                ' creation helper later.
                m_GPUtilities.DecodeFeatureLayer(pInputGPVal, pInputFClass, pQueryFilter)

                pGPParam = CType(m_ConvexHullParameterInfo.Element(1), IGPParameter)
                pInputGPVal = pGPParam.Value

                If TypeOf pInputGPVal Is IGPVariable Then pInputGPVal = m_GPUtilities.UnpackGPValue(pInputGPVal)
                ' The text path serves both as the target for the creation helper and as the
                ' prefix of the warning and error messages.
                Dim sOutPath As String = pInputGPVal.GetAsText
                Dim pGPEnvironment As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

                'delete the output feature class (layer) if it exists and overwrite output is true
                Dim pOutVal As IGPValue = Nothing
                ' If the output exists and OverwriteOutput is False, Execute stops before the
                ' license checks. If it is True, the value is only remembered here and deleted
                ' after both gates pass, so a failed gate leaves the existing data in place.
                If m_GPUtilities.Exists(pInputGPVal) Then
                    If pGPEnvironment.OverwriteOutput = True Then
                        pOutVal = pInputGPVal
                    Else
                        'the layer exists but overwrite is false
                        message.AddError(2, sOutPath + ResourceLoader.GetString(153605))
                        Exit Sub
                    End If
                End If

                ' Combines three LookupTables.Offsets entries, one of them doubled; any total
                ' other than 10 calls NotifyLicenseFailure and exits without adding anything to
                ' message.
                Dim pVersion As Integer = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)

                If pVersion <> 10 Then
                    NativeMethods.NotifyLicenseFailure(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                ' A second gate: if KeyTable.UnlockExecuteFunction fails with the emPassword
                ' value, Execute ends in the same way.
                If KeyTable.UnlockExecuteFunction(KeyTable.emPassword()) = False Then
                    NativeMethods.NotifyLicenseFailure(ResourceLoader.GetString(148))
                    Exit Sub
                End If

                If pOutVal IsNot Nothing Then
                    ' A warning is logged before the existing output is deleted.
                    message.AddWarning(sOutPath + ResourceLoader.GetString(153542))
                    m_GPUtilities.Delete(pOutVal)
                End If

                Dim sMsgTitile As String
                Dim sDisplayNameFull As String
                Dim bAddMessage As Boolean

                sMsgTitile = ResourceLoader.GetString(155425)
                sDisplayNameFull = DisplayName

                ' Opens progress reporting; bProgressOpen lets the Catch block know whether the
                ' closing call is needed.
                bAddMessage = DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(155480), sDisplayNameFull, True)
                bProgressOpen = True

                '+++++Create TempFeatureClass
                Dim pConvexHullOutputFClass As IFeatureClass = BufferBuilder.sCreateConvexHullTempFClass(pInputFClass, sOutPath, 0)

                If pConvexHullOutputFClass Is Nothing Then
                    ' The failure path logs an error, posts a status line, and then makes the same
                    ' closing call with False that the success path uses.
                    message.AddError(2, ResourceLoader.GetString(153836) + sDisplayNameFull + sMsgTitile)
                    bAddMessage = DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(54021), sDisplayNameFull, True)
                    bAddMessage = DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(54036), "", False)
                    Exit Sub
                End If

                ' The success path posts a status line and then closes progress with the same call
                ' used on failure.
                bAddMessage = DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(54127), sDisplayNameFull, True)

                bAddMessage = DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(54036), "", False)

                Exit Sub

            Catch
                ' Any exception becomes one error carrying Err.Description; progress is closed
                ' only if it was opened before the exception happened.
                message.AddError(2, ResourceLoader.GetString(155493) + Err.Description)
                If bProgressOpen Then DialogHelper.claUMsgsAndStats(ResourceLoader.GetString(54036), "", False)
            End Try
        End Sub
#End Region
    End Class
End Namespace
