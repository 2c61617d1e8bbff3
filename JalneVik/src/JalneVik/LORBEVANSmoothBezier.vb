' Defines a geoprocessing tool that reads a polyline feature layer and creates a new output
' through FeatureClassBuilder.CreateTightFeatureClassfromNS, either as a feature class or in
' coverage form. ParameterInfo fixes four parameters in a set order: input layer, output, a count
' from 2 to 20, and output form. Validate and Execute both address them by that index. Validate
' derives the output schema from the input's fields and packs it into the output parameter.
' Execute reads the values, runs existence, version and extension checks, deletes an output being
' overwritten, then builds the result and reports through message boxes.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports App

Namespace JalneVik

    ''' <summary>
    ''' Implements IGPFunction for the tool contract and IGPToolBackground so the host can ask
    ''' whether the tool may run in the background.
    ''' </summary>
    Public Class LORBEVANSmoothBezier
        Implements IGPFunction
        Implements IGPToolBackground
        ''' <summary>
        ''' Shared scratch value that Validate and Execute both overwrite while unpacking
        ''' parameters, so it never carries meaning from one call into the next.
        ''' </summary>
        Dim pValue As IGPValue
        ''' <summary>
        ''' Parameter definitions cached by Validate on its first call. Execute declares a local of
        ''' the same name and works on the passed values instead.
        ''' </summary>
        Dim m_parameters As IArray
        Dim gp As GPUtilities = New GPUtilities


#Region "IGPFunction Members"
        'a background tool

        Property CanRunInBackground() As Boolean Implements IGPToolBackground.CanRunInBackground
            Get
                'specified as background tool

                Return NativeMethods.BackgroundTool()
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        ''this property doesn't need to be translated
        ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return Tool_DisplayName(p_SmoothBezierTool)
            End Get
        End Property

        ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return NameFactory.GPToolName(4)
            End Get
        End Property

        ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 1115
            End Get
        End Property

        ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' Joins the application directory and the help file name by plain string
                ' concatenation, with no separator added in between.
                Return AppServices.ApplicationInstance.Info.DirectoryPath + mc_HelpFile
            End Get
        End Property

        ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return meta_SmoothBezierTool
            End Get
        End Property

        ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return Tool_Name(p_SmoothBezierTool)
            End Get
        End Property

        ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensing is decided entirely by KeyTable.StartLicensing. A False result marks the
            ' tool as unlicensed to the host.
            Return KeyTable.StartLicensing()
        End Function

        ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Try

                    ' The order of the Add calls below defines the indexes 0 to 3 that Validate
                    ' and Execute rely on, so reordering them breaks both methods.
                    Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                    Dim pFCdom As IGPFeatureClassDomain
                    Dim pParameter As IGPParameterEdit = New GPParameter

                    'inFeature
                    pFCdom = New GPFeatureClassDomain
                    ' Only polyline feature classes are offered or accepted as input.
                    pFCdom.AddType(esriGeometryType.esriGeometryPolyline)
                    pParameter.DataType = New GPFeatureLayerType
                    pParameter.Domain = pFCdom
                    pParameter.Value = New GPFeatureLayer()
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = mc_inFeature
                    pParameter.Name = mc_inFeature
                    pParameter.Enabled = True
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParameter)

                    'outFeatures
                    pParameter = New GPParameter
                    ' The output is declared as a data-element feature class whose schema Validate
                    ' fills in from the input before Execute runs.
                    pParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    pParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParameter.DisplayName = mc_outFeaturesInt
                    pParameter.Name = mc_outFeaturesInt
                    pParameter.Enabled = True
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParameter)


                    'Vertices
                    pParameter = New GPParameter
                    pParameter.DataType = New GPLongType
                    pParameter.Value = New GPLong
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = mc_nLocations
                    pParameter.Enabled = True
                    pParameter.Name = mc_nLocations
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' Inclusive range 2 to 20, with empty not allowed. For example, 1 is rejected
                    ' and 20 is accepted; Execute later converts the value with CShort.
                    Dim pDomain As IGPNumericDomain = New GPNumericDomain
                    pDomain.AllowEmpty = False
                    pDomain.LowLimit = 2
                    pDomain.LowLimitInclusive = True
                    pDomain.SetHighLimit(True, 20)

                    pParameter.Domain = pDomain
                    pArray.Add(pParameter)


                    'Output form
                    pParameter = New GPParameter
                    pParameter.DataType = New GPStringType
                    pParameter.Value = New GPString
                    pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pParameter.DisplayName = mc_outputForm
                    pParameter.Enabled = True
                    pParameter.Name = mc_outputForm
                    pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    Dim pCodedDom As IGPCodedValueDomain
                    pCodedDom = New GPCodedValueDomain
                    ' Only these two codes are offered here, but Validate also accepts
                    ' mc_CoverageLabel when it derives the form from the output text.
                    pCodedDom.AddStringCode(mc_FeatureClass, mc_FeatureClass)
                    pCodedDom.AddStringCode(mc_CoverageBase, mc_CoverageBase)

                    pParameter.Domain = pCodedDom
                    pArray.Add(pParameter)

                    Return pArray
                Catch
                    ' On any failure the caller gets Nothing, so Validate's loop over
                    ' m_parameters.Count throws and ends up in its own Catch.
                    Return Nothing
                End Try
            End Get
        End Property

        Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim i As Integer
            Dim pGPMessages As IGPMessages = New GPMessages
            Dim pGPParameter, pGPParameterin As IGPParameter
            Dim pMessage As IGPMessage
            Try

                NativeMethods.GetBackgroundProcess()

                ' Built once and then cached. Execute reads the actual parameter values from its
                ' own local array.
                If m_parameters Is Nothing Then m_parameters = ParameterInfo

                ' The framework's generic validation supplies the base messages, one per parameter
                ' index, and the loop below then refines them.
                pGPMessages = gp.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)


                ' Walks definitions and supplied values in parallel, so both arrays must have the
                ' same order and length as ParameterInfo builds them.
                For i = 0 To m_parameters.Count - 1
                    pGPParameter = m_parameters.Element(i)
                    pGPParameterin = paramvalues.Element(i)
                    pValue = gp.UnpackGPValue(pGPParameterin)
                    pMessage = pGPMessages.GetMessage(i)
                    ' Empty values are skipped, which leaves the output schema untouched until an
                    ' output path is given.
                    If pValue.IsEmpty = False Then
                        If i = 0 Then
                            If gp.Exists(pValue) Then
                                Dim myOut As String = pValue.GetAsText()
                                If myOut.Contains(mc_GPClipped) Then myOut = PathNormalizer.ConvertGPSourceCoverageToInfo(myOut)

                            End If

                        ElseIf i = 1 Then
                            Dim myOut As String = pValue.GetAsText()
                            If myOut.Contains(mc_GPClipped) Then myOut = PathNormalizer.ConvertGPSourceCoverageToInfo(myOut)
                            ' The form-dependent schema is chosen by the value
                            ' FieldHelper.RightOne returns for the output text, not by the
                            ' output-form parameter at index 3.
                            Dim myRightOneMyOut As String = FieldHelper.RightOne(myOut)
                            If Not myRightOneMyOut = String.Empty Then
                                Dim pGPParameterin2 As IGPParameter
                                pGPParameterin2 = paramvalues.Element(0)
                                Dim pValue2 As IGPValue
                                pValue2 = gp.UnpackGPValue(pGPParameterin2)
                                Dim inputDETable As IDETable
                                inputDETable = gp.DecodeDETable(pValue2)
                                ' If the input cannot be decoded as a table, validation of this
                                ' and any later parameter stops, keeping only the framework
                                ' messages.
                                If inputDETable Is Nothing Then Exit For
                                Dim inputDEFCLass As IDEFeatureClass = inputDETable
                                Dim fieldsEdit As IFieldsEdit
                                fieldsEdit = inputDETable.Fields
                                ' The input fields are cloned so the schema edits below never
                                ' touch the input's own field collection.
                                Dim clones As IClone = fieldsEdit
                                Dim SourceFieldEdit As IFieldsEdit = clones.Clone
                                Dim myNewFields As IFields
                                myNewFields = Nothing
                                If myRightOneMyOut = mc_FeatureClass Then
                                    myNewFields = FieldHelper.ChangeShapeLengthToNumberLength(CType(SourceFieldEdit, IFields), Nothing)

                                ElseIf myRightOneMyOut = mc_CoverageBase Or myRightOneMyOut = mc_CoverageLabel Then
                                    Dim bplus_Line As Boolean = True

                                    ' Only a True check result combined with bplus_Line set to
                                    ' False raises an error. A False check result lets the
                                    ' coverage path go on unchallenged.
                                    Dim okOrNot2 As Boolean = FieldHelper.CheckInputForPolyline(myOut, bplus_Line)

                                    If okOrNot2 Then
                                        If bplus_Line = False Then
                                            ' ReplaceError uses index i, so the message is tied to
                                            ' the output parameter. Exit For then stops checking
                                            ' any further parameters.
                                            pGPMessages.ReplaceError(i, 2, pGPParameter.DisplayName + " must be a /line-feature!")
                                            Exit For

                                        End If
                                    End If
                                    myNewFields = FieldHelper.RemoveShapeLength(CType(SourceFieldEdit, IFields))

                                Else
                                    ' Any other result of FieldHelper.RightOne is flagged as a
                                    ' misuse of the output parameter.
                                    pGPMessages.ReplaceError(i, 2, pGPParameter.DisplayName + " not correctly used!")
                                    Exit For
                                End If

                                ' If a helper returns Nothing, the unmodified clone of the input
                                ' fields is kept as the schema.
                                If Not myNewFields Is Nothing Then SourceFieldEdit = myNewFields

                                Dim HelpFNO As Long
                                Dim CheckfieldName2 As String = mc_oid

                                HelpFNO = SourceFieldEdit.FindField(CheckfieldName2)
                                ' FindField returns -1 when the name is absent, so the integer
                                ' mc_oid field is added only once and never duplicated.
                                If HelpFNO = -1 Then
                                    Dim theField2 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field()
                                    theField2.Name = mc_oid
                                    theField2.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                    SourceFieldEdit.AddField(theField2)
                                End If

                                Dim SourceValueForFC As IGPValue
                                ' Clones the output value so the edited copy, not the value in
                                ' use, carries the polyline shape type and the new fields.
                                Dim pClone As IClone = pValue
                                SourceValueForFC = pClone.Clone
                                Dim SourceFC As IDEFeatureClass = SourceValueForFC
                                SourceFC.ShapeType = esriGeometryType.esriGeometryPolyline
                                inputDETable = SourceFC
                                inputDETable.Fields = SourceFieldEdit
                                SourceValueForFC = inputDETable
                                ' Packing the edited value back into the parameter is what makes
                                ' the derived schema visible to the host before the tool runs.
                                gp.PackGPValue(SourceValueForFC, pGPParameterin)


                            End If
                        ElseIf i = 2 Then
                        ElseIf i = 3 Then

                        End If

                    End If

                Next

                Validate = pGPMessages

            Catch
                ' Any unexpected error is appended as a single error, and the framework messages
                ' gathered so far are still returned.
                pGPMessages.AddError(2, vbNewLine & "Error in code Validate  [" & Err.Description & "]" & mc_sorry)
                Validate = pGPMessages
            End Try
        End Function

#Region "#################Main  : Execute Tool   -  Code here ###############################################"

        Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

            Dim mycurrentFCLass As IFeatureClass = Nothing
            Dim bNoticeShown As Boolean = False

            Try

                ' The values passed in here are the parameters themselves, so the cached field
                ' from Validate plays no part in execution.
                Dim m_parameters As IArray = paramvalues '#### wichtig, einfach übernehmen
                Dim pGPParameter As IGPParameter
                pGPParameter = m_parameters.Element(0)
                pValue = pGPParameter.Value() 'unpack the value from the variable

                If TypeOf pValue Is IGPVariable Then
                    pValue = gp.UnpackGPValue(pValue)
                End If

                Dim pQueryFilter As IQueryFilter = Nothing
                ' Resolves the input layer into its feature class, which is later handed to
                ' FeatureClassBuilder as the source.
                gp.DecodeFeatureLayer(pValue, mycurrentFCLass, pQueryFilter)
                pGPParameter = m_parameters.Element(1) ' outputFeatures
                pValue = pGPParameter.Value() 'unpack the value from the variable

                If TypeOf pValue Is IGPVariable Then
                    pValue = gp.UnpackGPValue(pValue)
                End If

                Dim myGivenLayerName As String = pValue.GetAsText
                Dim pGPEnv As IGeoProcessorSettings = envMgr

                Dim pOutVal As IGPValue = Nothing
                ' An existing output either fails the run at once or, with overwrite enabled, is
                ' only remembered here for deletion later.
                If gp.Exists(pValue) Then

                    ' With overwrite enabled, the existing output is deleted after the version
                    ' and extension checks below.
                    If pGPEnv.OverwriteOutput = True Then
                        pOutVal = pValue
                    Else
                        message.AddError(2, myGivenLayerName + " already exists!")
                        Exit Sub
                    End If
                End If

                Dim nLocations As Short
                pGPParameter = m_parameters.Element(2) ' number of locations
                pValue = pGPParameter.Value()
                If TypeOf pValue Is IGPVariable Then
                    pValue = gp.UnpackGPValue(pValue)
                End If
                ' CShort throws on non-numeric text, and the error surfaces through the Catch
                ' below. The domain of 2 to 20 keeps valid values in range.
                nLocations = CShort(pValue.GetAsText)

                Dim OutputForm As String
                pGPParameter = m_parameters.Element(3) ' output form
                pValue = pGPParameter.Value() 'unpack the value from the variable

                If TypeOf pValue Is IGPVariable Then
                    pValue = gp.UnpackGPValue(pValue)
                End If
                OutputForm = pValue.GetAsText
                Dim bReturnToFC As Boolean
                ' Any form other than mc_FeatureClass, including the coverage form, sets
                ' bReturnToFC to False.
                If OutputForm = mc_FeatureClass Then
                    bReturnToFC = True
                Else
                    bReturnToFC = False
                End If

                '-------------------Version Check...  --------------------------

                Dim versionCode As Long
                ' The computed code must equal 10, or the tool reports a licensing notice and
                ' stops before anything is deleted or created.
                versionCode = 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9)
                If versionCode <> 10 Then
                    Dim bVersionMessage As Boolean = NativeMethods.NotLicensed(fct_f_SmoothBezierTool + " - is a 'ArcInfo only' Tool!")
                    Exit Sub
                End If

                ' Check the extension license is valid
                If Not KeyTable.CheckExtension(KeyTable.GetNamExtension()) Then
                    Dim bExtensionMessage As Boolean = NativeMethods.NotLicensed(fct_f_SmoothBezierTool + " - Extension is not licensed !")
                    Exit Sub
                End If
                '-------------------Version Check eND--------------------------

                If pOutVal IsNot Nothing Then
                    message.AddWarning(myGivenLayerName & mc_OverwriteData)
                    ' Deletion happens only after all checks have passed, just before the new
                    ' output is created under the same name.
                    gp.Delete(pOutVal)
                End If

                Dim pAppName As String = AppNamespace
                Dim processIDString As String = DisplayName
                Dim pMainMessage As String = mc_HelpTextTemporaryFiles
                Dim bBold As Boolean = True
                Dim BoldOK = DialogHelper.FormatMessagebox(pMainMessage, processIDString, bBold)
                ' From this point a message box has been shown, so the error path also issues the
                ' trailing blank call.
                bNoticeShown = True

                ' The count is passed twice, and the form flag chooses between feature class and
                ' coverage output. A Nothing result means creation failed.
                Dim myNewFC As IFeatureClass = FeatureClassBuilder.CreateTightFeatureClassfromNS(mycurrentFCLass, myGivenLayerName, "",
                                                         nLocations, nLocations, bReturnToFC, 0.0, 0.0)

                If myNewFC Is Nothing Then
                    message.AddError(2, vbNewLine & vbNewLine & mc_sorry & processIDString & pAppName)
                    pMainMessage = mc_HelpTextToopen
                    bBold = True
                    ' Each bold notice is followed by a blank, non-bold FormatMessagebox call. The
                    ' failure path and the success path both keep that pairing.
                    DialogHelper.FormatMessagebox(pMainMessage, processIDString, bBold)
                    pMainMessage = " "
                    Dim pEmptyTitle As String = " "
                    bBold = False
                    BoldOK = DialogHelper.FormatMessagebox(pMainMessage, pEmptyTitle, bBold)
                    Exit Sub

                End If

                pMainMessage = mc_HelpTextDone
                bBold = True
                DialogHelper.FormatMessagebox(pMainMessage, processIDString, bBold)
                pMainMessage = " "
                Dim pBlankTitle As String = " "
                bBold = False
                BoldOK = DialogHelper.FormatMessagebox(pMainMessage, pBlankTitle, bBold)


            Catch
                message.AddError(2, vbNewLine & "[Error in code  - Execute]  [" & Err.Description)
                ' Issues the trailing blank call only if the first notice was shown, so errors
                ' raised earlier in Execute produce no dialog at all.
                If bNoticeShown Then DialogHelper.FormatMessagebox(" ", " ", False)

            End Try
        End Sub

#End Region
#End Region


    End Class
End Namespace
