' Builds a geoprocessing tool that reads a polyline feature layer and writes a smoothed copy of
' its lines to a new feature class. The framework reads ParameterInfo to learn five parameters:
' the input layer, the output feature class, two bounded integers and a two-choice string. It
' calls Validate while they are edited and Execute to run the tool. Validate predicts the output
' schema from the input fields plus one integer field. Execute unpacks the values by position,
' handles overwrite, runs checks, then calls FeatureClassBuilder.SmoothLines inside a wait dialog.
' Both methods reuse m_inValue as scratch storage.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Implements the tool and background-run interfaces, so the geoprocessing framework reaches every
''' member here through those interfaces rather than by direct calls.
''' </summary>
Public Class LORBEVANSmoothBSpline
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value, overwritten at each step of
    ''' Validate and Execute, so it holds a meaningful value only right after it is assigned.
    ''' </summary>
    Private m_inValue As IGPValue
    ''' <summary>
    ''' Validate fills this template lazily; Execute reads the passed values from its own local array.
    ''' </summary>
    Private m_parameterInfo As IArray
    ''' <summary>
    ''' One utilities instance per tool object, shared by Validate and Execute for unpacking,
    ''' packing, existence checks, decoding and deleting values.
    ''' </summary>
    Private m_GPUtilities As GPUtilities = New GPUtilitiesClass()

#Region "IGPToolBackground Members"

    ''' <summary>
    ''' The setter discards its value, so each read asks NativeMethods afresh whether background
    ''' execution is allowed.
    ''' </summary>
    Public Property CanRunInBackground() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.IsBackgroundAllowed()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(10193)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.CreateToolName(5)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1115
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Joins the application directory and the resource string with no separator added, so
            ' any path separator must come from one of the two.
            Return AppServices.ApplicationInstance.Info.DirectoryPath + ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(188048)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2206)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Licensing is decided entirely by KeyTable; a False result makes the framework treat the
        ' tool as unlicensed.
        Return KeyTable.IsLicensed()
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Builds a fresh array on every read, and the order of the Add calls fixes indexes 0
            ' to 4, which Validate and Execute read by position, so reordering here breaks both.
            ' Any exception returns Nothing, which sends Validate into its catch block once it
            ' reads Count.
            Try
                ' Create an IArray object for all of the parameters
                Dim pParameters As IArray = New ArrayClass()


                'Set up parameter0
                Dim inFeature As IGPParameterEdit = New GPParameterClass()
                ' The feature class domain accepts only polyline geometry for the input layer.
                Dim pFeatureClassDom As IGPFeatureClassDomain = New GPFeatureClassDomainClass()
                pFeatureClassDom.AddType(esriGeometryType.esriGeometryPolyline)
                inFeature.DataType = New GPFeatureLayerType
                inFeature.Domain = pFeatureClassDom
                ' An empty feature layer value acts as the starting value until one is chosen.
                inFeature.Value = New GPFeatureLayer()
                inFeature.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeature.DisplayName = ResourceLoader.GetString(153949)
                inFeature.Name = ResourceLoader.GetString(153976)
                inFeature.Enabled = True
                inFeature.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(inFeature)

                inFeature = New GPParameterClass()
                ' The output is declared as a data element feature class so that Validate can
                ' write a predicted schema into it.
                inFeature.DataType = New DEFeatureClassType
                inFeature.Value = New DEFeatureClass()
                inFeature.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                inFeature.DisplayName = ResourceLoader.GetString(154003)
                inFeature.Name = ResourceLoader.GetString(154044)
                inFeature.Enabled = True
                inFeature.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(inFeature)

                inFeature = New GPParameterClass()
                inFeature.DataType = New GPLongType
                inFeature.Value = New GPLong
                inFeature.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeature.DisplayName = ResourceLoader.GetString(185062)
                inFeature.Enabled = True
                inFeature.Name = ResourceLoader.GetString(185103)
                inFeature.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Accepts whole numbers from 2 to 20 inclusive and rejects an empty value, so 1 or
                ' 21 fails validation; Execute later reads this value into nScale.
                Dim pNumDom As IGPNumericDomain = New GPNumericDomainClass()
                pNumDom.AllowEmpty = False
                pNumDom.LowLimit = 2
                pNumDom.LowLimitInclusive = True
                pNumDom.SetHighLimit(True, 20)
                inFeature.Domain = pNumDom

                pParameters.Add(inFeature)

                inFeature = New GPParameterClass()
                inFeature.DataType = New GPLongType
                inFeature.Value = New GPLong
                inFeature.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeature.DisplayName = ResourceLoader.GetString(185124)
                inFeature.Enabled = True
                inFeature.Name = ResourceLoader.GetString(185159)
                inFeature.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Accepts 3 to 10 inclusive with no empty value; Execute reads it into nSmooth.
                Dim pNumDom1 As IGPNumericDomain = New GPNumericDomainClass()
                pNumDom1.AllowEmpty = False
                pNumDom1.LowLimit = 3
                pNumDom1.LowLimitInclusive = True
                pNumDom1.SetHighLimit(True, 10)
                inFeature.Domain = pNumDom1

                pParameters.Add(inFeature)


                inFeature = New GPParameterClass()
                inFeature.DataType = New GPStringType()
                inFeature.Value = New GPString
                inFeature.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                inFeature.DisplayName = ResourceLoader.GetString(187947)
                inFeature.Enabled = True
                inFeature.Name = ResourceLoader.GetString(187976)
                inFeature.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code uses the same resource string for its value and its name; Execute maps
                ' the first choice to True and any other text to False.
                Dim pDefineDom As IGPCodedValueDomain = New GPCodedValueDomainClass()
                pDefineDom.AddStringCode(ResourceLoader.GetString(60130), ResourceLoader.GetString(60130))
                pDefineDom.AddStringCode(ResourceLoader.GetString(60145), ResourceLoader.GetString(60145))
                inFeature.Domain = pDefineDom

                pParameters.Add(inFeature)

                Return pParameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the framework's standard checks first, then walks the parameters and acts only on
    ''' non-empty values. Only index 1, the output, gets extra work: an output schema derived from
    ''' the input. Several paths return early and skip the remaining parameters.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim returnMessages As IGPMessages = New GPMessagesClass()

        ' Get all the parameters into an array
        Dim paramCount As Integer
        Try
            ' Native initialization runs on every validation pass, before the template or any
            ' value is touched.
            NativeMethods.Initialize()
            ' The template is built once and then reused on later calls.
            If m_parameterInfo Is Nothing Then
                m_parameterInfo = ParameterInfo
            End If


            ' The result holds one message per parameter, in parameter order, which the loop reads
            ' with GetMessage and overwrites with ReplaceError.
            returnMessages = m_GPUtilities.InternalValidate(m_parameterInfo, paramvalues, updateValues, True, envMgr)

            For paramCount = 0 To m_parameterInfo.Count - 1
                Dim pTmpParam As IGPParameter = m_parameterInfo.Element(paramCount)
                ' paramvalues and the template are indexed in parallel, so paramvalues must have
                ' at least as many elements as the template.
                Dim lpastParam As IGPParameter = paramvalues.Element(paramCount)
                m_inValue = m_GPUtilities.UnpackGPValue(lpastParam)

                Dim paramValue As IGPMessage
                paramValue = returnMessages.GetMessage(paramCount)
                If Not m_inValue.IsEmpty Then
                    If paramCount = 0 Then
                        '  'check if the feature class exists
                        If m_GPUtilities.Exists(m_inValue) Then
                            Dim sValue As String = m_inValue.GetAsText
                            ' Protection characters are stripped only when the text contains the
                            ' marker string.
                            If sValue.Contains(ResourceLoader.GetString(53818)) Then sValue = PathNormalizer.RemoveProtectionChars(sValue)
                        End If
                    ElseIf paramCount = 1 Then
                        Dim sValue As String = m_inValue.GetAsText
                        If sValue.Contains(ResourceLoader.GetString(53818)) Then sValue = PathNormalizer.RemoveProtectionChars(sValue)
                        ' The output path decides the workspace kind; an empty result leaves the
                        ' output parameter untouched.
                        Dim sWorksapace = FieldHelper.GetWorkspaceFromPath(sValue)
                        If sWorksapace <> String.Empty Then
                            Dim pInputGP As IGPValue
                            Dim pParam As IGPParameter
                            pParam = paramvalues.Element(0)
                            pInputGP = m_GPUtilities.UnpackGPValue(pParam)
                            Dim pDeTable As IDETable = m_GPUtilities.DecodeDETable(pInputGP)
                            ' If the input cannot be decoded as a table, for example because no
                            ' input is set yet, validation ends here with the messages gathered so
                            ' far.
                            If pDeTable Is Nothing Then Return returnMessages

                            Dim pFeatureClass As IDEFeatureClass = pDeTable
                            ' The input field set is cloned so that the edits below never change
                            ' the input's own description.
                            Dim pFieldsX As IFieldsEdit = pDeTable.Fields
                            Dim pClone As IClone = pFieldsX
                            Dim pFieldsXClone As IFieldsEdit = pClone.Clone
                            Dim pNewFields As IFields = Nothing
                            ' Three workspace kinds are handled: the first gets shapefile field
                            ' rules, the next two get geodatabase rules, and any other kind gets
                            ' an error on the output parameter.
                            If sWorksapace = ResourceLoader.GetString(62093) Then
                                pNewFields = FieldHelper.CloneShapefileOutputFields(pFieldsXClone, Nothing)
                            ElseIf sWorksapace = ResourceLoader.GetString(66182) Or sWorksapace = ResourceLoader.GetString(62112) Then
                                Dim bCheck As Boolean = True
                                ' bCheck is passed by reference; when the output already exists
                                ' and the helper sets it to False, the output parameter is marked
                                ' as an error and validation stops.
                                If FieldHelper.OutputFeatureClassExists(sValue, bCheck) Then
                                    If bCheck = False Then
                                        returnMessages.ReplaceError(paramCount, 2, pTmpParam.DisplayName & ResourceLoader.GetString(155214))
                                        Return returnMessages
                                    End If
                                End If
                                pNewFields = FieldHelper.CloneGeodatabaseOutputFields(pFieldsXClone)
                            Else
                                returnMessages.ReplaceError(paramCount, 2, pTmpParam.DisplayName & ResourceLoader.GetString(155366))
                                Return returnMessages
                            End If
                            ' The helper's result replaces the clone only when it is not Nothing;
                            ' otherwise the unaltered clone is used.
                            If Not pNewFields Is Nothing Then pFieldsXClone = pNewFields
                            ' Check for matching field Name
                            Dim nFieldIndex As Long = pFieldsXClone.FindField(ResourceLoader.GetString(64580))
                            If nFieldIndex = -1 Then
                                'Add the field
                                Dim fieldEdit As IFieldEdit = New FieldClass()
                                fieldEdit.Name = ResourceLoader.GetString(64580)
                                fieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsXClone.AddField(fieldEdit)
                            End If

                            ' The output value is cloned, set to polyline shape and given the new
                            ' field set, then packed back into the output parameter so the
                            ' framework and later tools see the predicted schema.
                            pClone = m_inValue
                            Dim pTempGP As IGPValue = pClone.Clone
                            Dim pOutputFeatureClass As IDEFeatureClass = pTempGP
                            pOutputFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            Dim pOutputDeTable As IDETable = pOutputFeatureClass
                            pOutputDeTable.Fields = pFieldsXClone

                            pInputGP = pOutputDeTable
                            m_GPUtilities.PackGPValue(pInputGP, lpastParam)
                        End If

                    ElseIf paramCount = 2 Then
                    ElseIf paramCount = 3 Then
                    ElseIf paramCount = 4 Then

                    Else
                    End If
                End If
            Next paramCount

            Return returnMessages
        Catch ex As Exception
            ' Any exception becomes a single error whose text wraps Err.Description between two
            ' resource strings.
            returnMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return returnMessages
        End Try

    End Function
    ''' <summary>
    ''' Reads the five values by position and stops on an existing output when overwrite is off. It
    ''' runs two native checks before removing any old output, then calls SmoothLines and reports
    ''' failure through message. Any exception also closes the wait dialog if one was opened.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bMinSurfer As Boolean
        Dim nScale As Short, nSmooth As Short
        Dim newFC As IFeatureClass = Nothing
        Dim bDialogShown As Boolean = False
        Try
            ' Get the Parameters

            Dim m_parameterInfo As IArray = paramvalues
            Dim inFeatures As IGPParameter = m_parameterInfo.Element(0)
            m_inValue = inFeatures.Value
            ' A value can arrive wrapped in a variable, as in a model, and must be unpacked before
            ' use; the same pattern repeats for each parameter.
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills newFC by reference with the feature class behind the input layer.
            m_GPUtilities.DecodeFeatureLayer(m_inValue, newFC, pQueryFilter)
            Dim outdata As IGPParameter = m_parameterInfo.Element(1)
            m_inValue = outdata.Value
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
            End If
            Dim outString As String = m_inValue.GetAsText
            Dim GpSettings As IGeoProcessorSettings = envMgr
            ' An existing output is deleted, with a warning, only when overwrite is on, once the
            ' checks below have passed. Otherwise the tool reports an error and stops before doing
            ' any work.
            Dim pOutVal As IGPValue = Nothing
            ' pOutVal holds the existing output until the checks below pass, then that output is
            ' deleted.
            If m_GPUtilities.Exists(m_inValue) Then
                If GpSettings.OverwriteOutput Then
                    pOutVal = m_inValue
                Else
                    message.AddError(2, outString & ResourceLoader.GetString(153605))
                    Exit Sub
                End If
            End If
            outdata = m_parameterInfo.Element(2)
            m_inValue = outdata.Value
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
            End If
            ' The text is converted implicitly to Short; the 2 to 20 domain keeps the value in
            ' range when validation has run.
            nScale = m_inValue.GetAsText
            outdata = m_parameterInfo.Element(3)
            m_inValue = outdata.Value
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
            End If
            nSmooth = m_inValue.GetAsText

            outdata = m_parameterInfo.Element(4)
            m_inValue = outdata.Value
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_GPUtilities.UnpackGPValue(m_inValue)
            End If
            Dim bMinSurf As String
            bMinSurf = m_inValue.GetAsText
            ' Only an exact match with the first coded value sets the flag; the second choice or
            ' any other text leaves it False.
            If bMinSurf = ResourceLoader.GetString(60130) Then
                bMinSurfer = True
            Else
                bMinSurfer = False
            End If

            ' Three entries of LookupTables.Offsets are combined as twice element 5 plus elements
            ' 2 and 9, truncated by CInt, and must equal 10. Otherwise an error goes through
            ' NativeMethods and the tool returns without adding a geoprocessing message.
            If CInt(2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)) <> 10 Then
                Dim bRet = NativeMethods.WriteError(ResourceLoader.GetString(148))
                Exit Sub
            End If
            'Check required extension
            If KeyTable.CheckExtension(KeyTable.GetProductCode()) = False Then
                Dim bRet = NativeMethods.WriteError(ResourceLoader.GetString(148))
                Exit Sub
            End If

            ' Deletion happens only after every check has passed, so a failed check never removes
            ' existing data.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outString & ResourceLoader.GetString(153542))
                m_GPUtilities.Delete(pOutVal)
            End If

            Dim sMsg As String = ResourceLoader.GetString(155425)
            Dim sCaption As String = DisplayName
            DialogHelper.ShowWaitDialog(ResourceLoader.GetString(155480), sCaption, True)
            ' The flag is set right after the dialog opens so the catch block closes it only when
            ' it was actually shown.
            bDialogShown = True
            ' Create output feature class
            Dim newOutFC As IFeatureClass = FeatureClassBuilder.SmoothLines(newFC, outString, ResourceLoader.GetString(59409), nScale, nSmooth, bMinSurfer, 0.0, 0.0)
            ' On failure an error is added, a status text is shown, and the dialog is then closed
            ' by the call with False.
            If newOutFC Is Nothing Then
                message.AddError(2, ResourceLoader.GetString(153836) & sCaption & sMsg)
                DialogHelper.ShowWaitDialog(ResourceLoader.GetString(54021), sCaption, True)
                DialogHelper.ShowWaitDialog(ResourceLoader.GetString(54036), "", False)
                Exit Sub
            End If
            ' On success the dialog first shows a completion text and is then closed by the call
            ' with False.
            DialogHelper.ShowWaitDialog(ResourceLoader.GetString(54127), sCaption, True)
            DialogHelper.ShowWaitDialog(ResourceLoader.GetString(54036), "", False)
        Catch ex As Exception
            ' The error wraps Err.Description, and the dialog is closed only if it had been
            ' opened.
            message.AddError(2, ResourceLoader.GetString(185527) & Err.Description)
            If bDialogShown Then DialogHelper.ShowWaitDialog(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

#End Region

End Class
End Namespace
