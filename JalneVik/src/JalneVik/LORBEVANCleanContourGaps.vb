' Exposes a polyline processing routine as a geoprocessing tool with four positional parameters:
' an input polyline layer, an output feature class, a non-negative gap distance and a numeric
' field of the input. ParameterInfo builds the parameter template. Validate caches that template
' in m_paramvalues, matches the user's values to it by index, and writes the expected output
' schema back into the output parameter. Execute unpacks the same positions, checks overwrite and
' licensing, and deletes any existing output. It then hands the work to
' FeatureClassBuilder.CleanContourGaps and brackets that call with log entries.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.AnalysisTools
Imports App

Namespace JalneVik
Public Class LORBEVANCleanContourGaps
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground

    ''' <summary>
    ''' Parameter template, built on the first Validate call from ParameterInfo and reused
    ''' afterwards. Execute declares a local of the same name, so run values never replace this
    ''' field.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Scratch slot reused for each unpacked parameter value in both Validate and Execute, so its
    ''' content only means something right after it is assigned.
    ''' </summary>
    Private m_pInval As IGPValue

    Public Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
        Get
            ' Evaluated on every read; the setter below discards any value assigned to the
            ' property.
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(37005)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim lIndex As Integer = 96
            Return NameFactory.GetNameObject(lIndex)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1010
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain concatenation, so no separator is inserted between the application directory
            ' and the resource text.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(186071)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(5551)
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsToolLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This UID is later given to the field parameter as its control, so that parameter is
            ' edited with that control rather than the default one.
            Dim pUIDMulti As New UIDClass
            ' Any failure while building the list returns Nothing. Validate then throws on the
            ' template's Count and reports the failure through its own Catch.
            Try
                pUIDMulti.Value = ResourceLoader.GetString(152444)
                Dim paramList As IArray = New ArrayClass
                'Input Data Layer
                Dim inLayerP As IGPParameterEdit = New GPParameterClass()
                ' The domain limits the input to polyline layers, matching the polyline shape that
                ' Validate forces on the output.
                Dim inFeatureLayerDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                inFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolyline)
                inLayerP.DataType = New GPFeatureLayerTypeClass
                inLayerP.Domain = inFeatureLayerDomain
                inLayerP.Value = New GPFeatureLayerClass
                inLayerP.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inLayerP.DisplayName = ResourceLoader.GetString(153949)
                inLayerP.Name = ResourceLoader.GetString(153976)
                inLayerP.Enabled = True
                inLayerP.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramList.Add(inLayerP)


                'Output Feature Class
                Dim outputLayerP As IGPParameterEdit = New GPParameterClass()
                outputLayerP.DataType = New DEFeatureClassTypeClass
                outputLayerP.Value = New DEFeatureClassClass
                outputLayerP.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outputLayerP.DisplayName = ResourceLoader.GetString(154003)
                outputLayerP.Name = ResourceLoader.GetString(154044)
                outputLayerP.Enabled = True
                outputLayerP.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramList.Add(outputLayerP)

                'Adjacent Max Gap
                Dim adjacentMaxGap As IGPParameterEdit = New GPParameterClass()
                adjacentMaxGap.DataType = New GPDoubleTypeClass
                adjacentMaxGap.Value = New GPDoubleClass
                adjacentMaxGap.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                adjacentMaxGap.DisplayName = ResourceLoader.GetString(186122)
                adjacentMaxGap.Enabled = True
                adjacentMaxGap.Name = ResourceLoader.GetString(186139)
                adjacentMaxGap.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramList.Add(adjacentMaxGap)

                Dim attRename As IGPParameterEdit = New GPParameterClass()
                attRename.DataType = New FieldTypeClass
                ' Only small integer, integer, single and double fields pass this domain, so the
                ' chosen field always holds numbers.
                Dim fldsDomain As IGPFieldDomain = New GPFieldDomainClass
                fldsDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fldsDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fldsDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fldsDomain.AddType(esriFieldType.esriFieldTypeDouble)
                attRename.Domain = fldsDomain
                attRename.Value = New FieldClass
                attRename.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                attRename.DisplayName = ResourceLoader.GetString(179684)
                attRename.Enabled = True
                ' The dependency refers to the input parameter by the same resource string used
                ' for inLayerP.Name. If either string changes on its own, the field list no longer
                ' follows the chosen layer.
                attRename.AddDependency(ResourceLoader.GetString(153976))
                attRename.Name = ResourceLoader.GetString(179709)
                attRename.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                attRename.ControlCLSID = pUIDMulti
                paramList.Add(attRename)

                ' The list order (0 input, 1 output, 2 gap, 3 field) gives the indexes that
                ' Validate and Execute read.
                Return paramList
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim messageList As IGPMessages = New GPMessagesClass()
        Dim paramSource As IGPParameter
        Dim paramTarget As IGPParameter
        Dim messageTarget As IGPMessage

        Try
            NativeMethods.InitializeExtensions()
            If m_paramvalues Is Nothing Then
                m_paramvalues = Me.ParameterInfo
            End If

            ' Standard validation runs first and returns one message per parameter. The loop below
            ' may replace those messages at the same index.
            messageList = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_paramvalues.Count - 1
                paramSource = m_paramvalues.Element(i)
                paramTarget = paramvalues.Element(i)
                m_pInval = m_gpUtilities.UnpackGPValue(paramTarget)
                messageTarget = messageList.GetMessage(i)

                If Not m_pInval.IsEmpty Then  'now with the values that aren't empty...
                    If i = 0 Then 'Input Layer
                        Dim strInput As String
                        If m_gpUtilities.Exists(m_pInval) Then
                            strInput = m_pInval.GetAsText
                            If strInput.Contains(ResourceLoader.GetString(53818)) Then
                                strInput = PathNormalizer.RemoveSchemaLock(strInput)
                            End If

                        End If
                    ElseIf i = 1 Then 'Output Feature Class
                        Dim outputFC As String = m_pInval.GetAsText
                        If outputFC.Contains(ResourceLoader.GetString(53818)) Then
                            outputFC = PathNormalizer.RemoveSchemaLock(outputFC)
                        End If
                        ' An empty workspace name skips the schema step, so the output parameter
                        ' keeps the value the user entered.
                        Dim outGDBName As String = FieldHelper.GetGDBName(outputFC)
                        If outGDBName <> String.Empty Then
                            Dim pInlayer As IGPParameter = paramvalues.Element(0)
                            Dim pIn As IGPValue = m_gpUtilities.UnpackGPValue(pInlayer)
                            Dim pInTable As IDETable = m_gpUtilities.DecodeDETable(pIn)
                            ' If the input cannot be decoded, Exit For ends the loop, so the gap
                            ' parameter is not checked in this pass.
                            If pInTable Is Nothing Then Exit For
                            Dim pInfc As IDEFeatureClass = CType(pInTable, IDEFeatureClass)

                            Dim inFieldsEdit As IFieldsEdit = pInTable.Fields 'get the field
                            Dim pclone As IClone = inFieldsEdit
                            ' The input fields are cloned, so dropping read-only fields below does
                            ' not change the input table's own field set.
                            Dim inputFieldsEdit As IFieldsEdit = CType(pclone.Clone, IFieldsEdit)
                            Dim NewFlds As IFields = Nothing

                            ' The output workspace kind decides how read-only fields are removed.
                            ' Any kind that matches none of the three resource strings gets an
                            ' error on the output parameter and stops the loop.
                            If outGDBName = ResourceLoader.GetString(62093) Then
                                NewFlds = FieldHelper.RemoveReadOnlyFieldsMapped(inputFieldsEdit, Nothing)
                            ElseIf (outGDBName = ResourceLoader.GetString(66182) Or outGDBName = ResourceLoader.GetString(62112)) Then
                                'Check if selected at least 1 field
                                Dim blnSelectingFields As Boolean = True
                                ' When a field selection applies and blnSelectingFields comes back
                                ' False, no field was chosen. The output parameter gets an error
                                ' and validation of later parameters stops.
                                If FieldHelper.HasSelectedFields(outputFC, blnSelectingFields) Then
                                    If blnSelectingFields = False Then
                                        messageList.ReplaceError(i, 2, paramTarget.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If

                                NewFlds = FieldHelper.RemoveReadOnlyFields(inputFieldsEdit)
                            Else
                                messageList.ReplaceError(i, 2, paramTarget.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' If the cleanup returns Nothing, the cloned fields are kept with
                            ' nothing removed.
                            If Not NewFlds Is Nothing Then
                                inputFieldsEdit = CType(NewFlds, IFieldsEdit)
                            End If
                            ' The output value is cloned, given polyline shape and the cleaned
                            ' fields, then packed back into the parameter. Later tools in a model
                            ' can then see the output schema before the run.
                            pclone = CType(m_pInval, IClone)
                            Dim pOutval2 As IGPValue = CType(pclone.Clone, IGPValue)
                            Dim outDataset As IDEFeatureClass = CType(pOutval2, IDEFeatureClass)  'the output dataset
                            outDataset.ShapeType = esriGeometryType.esriGeometryPolyline

                            pInTable = CType(outDataset, IDETable)


                            pInTable.Fields = inputFieldsEdit

                            pOutval2 = CType(pInTable, IGPValue)
                            m_gpUtilities.PackGPValue(pOutval2, paramTarget)
                        End If

                    ElseIf i = 2 Then   'Adjacent Max Gap
                        ' Zero passes, while a value such as -1.5 gets an error. Text that CDbl
                        ' cannot convert throws and is reported by the Catch below.
                        If CDbl(m_pInval.GetAsText) < 0 Then
                            messageList.ReplaceError(i, 2, paramTarget.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    End If

                End If

            Next
            Return messageList

        Catch
            ' Any exception becomes one extra error holding Err.Description, and the messages
            ' gathered up to that point are still returned.
            messageList.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return messageList
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inFeatureClass As IFeatureClass = Nothing
        Dim pOutFC As IFeatureClass
        Dim paramvar As IGPParameter
        Dim fldName As String = String.Empty
        Dim bLogOpen As Boolean = False
        Try
            ' A local array holds the values of this run; the template kept for Validate stays.
            Dim m_paramvalues As IArray = paramvalues
            Dim pVar As IGPParameter = m_paramvalues.Element(0)  'input data layer
            m_pInval = pVar.Value
            ' Values that come from model variables arrive wrapped and are unpacked first. The
            ' same step is repeated for each parameter below.
            If TypeOf m_pInval Is IGPVariable Then
                m_pInval = m_gpUtilities.UnpackGPValue(m_pInval)
            End If

            ' Fills inFeatureClass from the layer value; the query filter output is discarded.
            m_gpUtilities.DecodeFeatureLayer(m_pInval, inFeatureClass, Nothing)

            paramvar = m_paramvalues.Element(1)  'output feature class
            m_pInval = paramvar.Value

            If TypeOf m_pInval Is IGPVariable Then
                m_pInval = m_gpUtilities.UnpackGPValue(m_pInval)
            End If

            Dim outFeatureClass As String = m_pInval.GetAsText
            Dim environment As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' When overwrite is on, an existing output is deleted before the run, with a warning,
            ' once the checks below have passed.
            Dim pOutVal As IGPValue = Nothing
            If m_gpUtilities.Exists(m_pInval) Then
                If environment.OverwriteOutput Then
                    pOutVal = m_pInval
                Else
                    ' Without overwrite, an existing output ends the run here before anything is
                    ' written or deleted.
                    message.AddError(2, outFeatureClass & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If

            paramvar = m_paramvalues.Element(2)  'adjacentMaxGap
            m_pInval = paramvar.Value
            If TypeOf m_pInval Is IGPVariable Then
                m_pInval = m_gpUtilities.UnpackGPValue(m_pInval)
            End If
            ' The gap is parsed again from its text. Validate rejects negatives, but a parse
            ' failure here still falls into the Catch.
            Dim aGap As Double = CDbl(m_pInval.GetAsText)

            paramvar = m_paramvalues.Element(3)
            m_pInval = paramvar.Value
            If TypeOf m_pInval Is IGPVariable Then
                m_pInval = m_gpUtilities.UnpackGPValue(m_pInval)
            End If
            ' The field is passed on only by its name text.
            fldName = m_pInval.GetAsText


            ' When this expression over the table entries is not 10, a message is shown and the
            ' run ends. This happens before any existing output is deleted or any new one is
            ' created.
            If Not (2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) = 10) Then
                Dim pResult As Boolean = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' A second check asks KeyTable about the current product code and ends the run the
            ' same way when it fails.
            If Not KeyTable.IsProductLicensed(KeyTable.GetProductCode()) Then
                Dim pResult As Boolean = NativeMethods.ShowLicenseMessage(ResourceLoader.GetString(148))
                Exit Sub
            End If


            If pOutVal IsNot Nothing Then
                message.AddWarning(outFeatureClass & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim strComment As String = ResourceLoader.GetString(155425)
            Dim NameString As String = Me.DisplayName

            ' Each later path writes the closing entry (resource 54036). bLogOpen lets the Catch
            ' write that closing entry only after this opening entry exists.
            DialogHelper.WriteLogEntry(ResourceLoader.GetString(155480), NameString, True)
            bLogOpen = True

            ' A Nothing result counts as failure. An error naming the tool is added, and the
            ' failure entry is logged before the log is closed.
            pOutFC = FeatureClassBuilder.CleanContourGaps(inFeatureClass, outFeatureClass, fldName, aGap)

            If pOutFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & NameString & strComment)
                DialogHelper.WriteLogEntry(ResourceLoader.GetString(54021), NameString, True)
                DialogHelper.WriteLogEntry(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            Else
                DialogHelper.WriteLogEntry(ResourceLoader.GetString(54127), NameString, True)
                DialogHelper.WriteLogEntry(ResourceLoader.GetString(54036), "", False)
            End If

        Catch
            ' Errors from any step end up here as one error with Err.Description. The log is
            ' closed only if it was opened, so an early failure leaves no stray closing entry.
            message.AddError(2, ResourceLoader.GetString(186156) & Err.Description)
            If bLogOpen Then DialogHelper.WriteLogEntry(ResourceLoader.GetString(54036), "", False)
        End Try
    End Sub
End Class
End Namespace
