' Defines a tool for the ArcGIS geoprocessing framework that generalizes a polygon feature layer
' into a new output feature class. The host asks ParameterInfo for four parameter definitions,
' calls Validate while the user edits values, and then calls Execute with the final values.
' Validate caches the definitions in pParameters and rebuilds the output parameter's schema from
' the input layer's fields. Execute unpacks each value, runs an integrity check and a license
' check, deletes an existing output when overwriting is allowed, and hands the work to one of two
' generalization routines chosen by the optional Boolean. Both methods reuse the pValue field as
' scratch storage and share one GPUtilities instance.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
Public Class LORBEVANGeneralizePolygons
    Implements IGPFunction, IGPToolBackground

    ''' <summary>
    ''' Scratch holder overwritten by every unpack in both Validate and Execute, so it only ever
    ''' holds the value read most recently.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled from ParameterInfo on the first Validate call and reused
    ''' afterwards; Execute declares a local of the same name and never reads this field.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, pack, decode, existence check and delete in this
    ''' class.
    ''' </summary>
    Private pGPUtilities As IGPUtilities = New GPUtilitiesClass

    '^ IGPToolBackground Properties
    Public Property CanRunInBackground As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            ' The setter discards the assigned value, so this always reports whatever
            ' NativeMethods returns.
            Return NativeMethods.CanRunInBackGround
        End Get
        Set(value As Boolean)

        End Set
    End Property

    '^ IGPFunction Properties
    Private ReadOnly Property DisplayName As String Implements IGPFunction.DisplayName
        Get
            Return ResourceLoader.PermanentStrings(28979)
        End Get
    End Property

    Private ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.ReturnWizardToolName(77)
        End Get
    End Property

    Private ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1064 ' arbitrary number for custom toolbox function help context ( Right Mouse Click > What's This )
        End Get
    End Property
    Private ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory path, with no
            ' separator added here.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.PermanentStrings(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.PermanentStrings(183913)
        End Get
    End Property

    Private ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' must be unique within a toolbox
            Return ResourceLoader.PermanentStrings(4672)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        '^ Some Licensing checks
        Return KeyTable.ETisLicensed
    End Function
    ''' <summary>
    ''' A new array is built on every read. Validate and Execute address parameters purely by index
    ''' 0 to 3, so this order must stay in step with both. Any exception while building returns
    ''' Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                Dim pArrayOut As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPDomainOut As IGPFeatureClassDomain
                Dim pParamOut As IGPParameterEdit = New GPParameterClass

                '^ Parameter 0
                pGPDomainOut = New GPFeatureClassDomainClass
                ' The domain limits the input layer to polygon geometry.
                pGPDomainOut.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParamOut.DataType = New GPFeatureLayerTypeClass
                pParamOut.Domain = pGPDomainOut
                pParamOut.Value = New GPFeatureLayerClass
                pParamOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamOut.DisplayName = ResourceLoader.PermanentStrings(153949)
                pParamOut.Name = ResourceLoader.PermanentStrings(153976)
                pParamOut.Enabled = True
                pParamOut.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayOut.Add(pParamOut)

                '^ Parameter 1
                pParamOut = New GPParameterClass
                ' The output starts as an empty DE feature class; Validate fills in its shape type
                ' and fields.
                pParamOut.DataType = New DEFeatureClassTypeClass
                pParamOut.Value = New DEFeatureClassClass
                pParamOut.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamOut.DisplayName = ResourceLoader.PermanentStrings(154003)
                pParamOut.Name = ResourceLoader.PermanentStrings(154044)
                pParamOut.Enabled = True
                pParamOut.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayOut.Add(pParamOut)

                '^ Parameter 2
                pParamOut = New GPParameterClass
                ' The double's only check is in Validate, which rejects negative values.
                pParamOut.DataType = New GPDoubleTypeClass
                pParamOut.Value = New GPDoubleClass
                pParamOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamOut.DisplayName = ResourceLoader.PermanentStrings(183968)
                pParamOut.Name = ResourceLoader.PermanentStrings(184009)
                pParamOut.Enabled = True
                pParamOut.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayOut.Add(pParamOut)

                '^ Parameter 3 
                pParamOut = New GPParameterClass
                pParamOut.DataType = New GPBooleanTypeClass
                pParamOut.Value = New GPBooleanClass
                pParamOut.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamOut.DisplayName = ResourceLoader.PermanentStrings(184050)
                pParamOut.Enabled = True
                pParamOut.Name = ResourceLoader.PermanentStrings(184129)
                ' This is the only optional parameter, yet Execute still casts its value to
                ' IGPBoolean and reads it.
                pParamOut.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArrayOut.Add(pParamOut)

                Return pArrayOut

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's shared validation first, then adds tool-specific checks whose errors
    ''' overwrite the per-parameter messages at the same index.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim msgs As IGPMessages = New GPMessagesClass
        Dim featureClass As IFeatureClass = Nothing
        Dim dataType As IGPDataType
        Dim domain As IGPDomain
        Dim sPath As String
        Try
            NativeMethods.Postet()

            ' Definitions are needed below to read each parameter's DisplayName and DataType.
            If pParameters Is Nothing Then
                pParameters = Me.ParameterInfo
            End If

            '^ make the variant validation and update ability in a central place for all tools
            msgs = pGPUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)
            Dim paramDef As IGPParameter
            ' The loop index selects the definition, the supplied value and the message for the
            ' same parameter.
            For i As Integer = 0 To pParameters.Count - 1
                paramDef = pParameters.Element(i)
                dataType = paramDef.DataType
                domain = paramDef.Domain
                Dim paramValue As IGPParameter = paramvalues.Element(i)
                pValue = pGPUtilities.UnpackGPValue(paramValue)
                Dim msg As IGPMessage = msgs.GetMessage(i)
                ' Empty values get no tool-specific checks.
                If Not pValue.IsEmpty Then

                    If i = 0 Then
                        'check whether the value contains the temporary strings
                        If (pGPUtilities.Exists(pValue)) Then
                            sPath = pValue.GetAsText
                            If sPath.Contains(ResourceLoader.PermanentStrings(53818)) Then
                                sPath = PathNormalizer.LookForTempString(sPath)
                            End If
                        End If
                    ElseIf i = 1 Then
                        Dim fNamComputer As String = pValue.GetAsText
                        ' The output name goes through the same normalization as the input path
                        ' before it is checked as a file name.
                        If fNamComputer.Contains(ResourceLoader.PermanentStrings(53818)) Then
                            fNamComputer = PathNormalizer.LookForTempString(fNamComputer)
                        End If
                        ' now check if that value is a valid string in Windows; if not create one
                        Dim secondParam As String = FieldHelper.ValidateFileName(fNamComputer)
                        ' An empty result from ValidateFileName skips schema building entirely.
                        If Not secondParam = String.Empty Then
                            '^ Get the first parameter value, build the output fields and update the pvalue
                            Dim outputFeaturesGPParameter As IGPParameter = paramvalues.Element(0)
                            Dim outputFeaturesGPValue As IGPValue = pGPUtilities.UnpackGPValue(outputFeaturesGPParameter)

                            Dim outputDeTable As IDETable = pGPUtilities.DecodeDETable(outputFeaturesGPValue)
                            ' If the input cannot be decoded as a DE table, the loop ends here, so
                            ' parameter 2 is not checked on this pass.
                            If outputDeTable Is Nothing Then Exit For
                            Dim pSourceDEFC As IDEFeatureClass = outputDeTable
                            Dim pFields As IFieldsEdit = outputDeTable.Fields
                            Dim pFieldsClone As IClone = pFields
                            Dim pFldChk As IFields
                            Dim pDEFC As IDEFeatureClass
                            Dim pFCelement As IClone
                            Dim pFieldsEdit As IFieldsEdit

                            ' Clone Fields from the selected Layer's table & modify
                            pFieldsEdit = CType(pFieldsClone.Clone, IFieldsEdit)
                            pFldChk = Nothing

                            Dim nextNames As Long
                            ' Three validated names are accepted, each selecting a field set; any
                            ' other name records an error and ends the loop.
                            If secondParam = ResourceLoader.PermanentStrings(62093) Then
                                pFldChk = FieldHelper.CreateFieldsForCentroids(CType(pFieldsEdit, IFields), Nothing)
                            ElseIf secondParam = ResourceLoader.PermanentStrings(66182) _
                            Or secondParam = ResourceLoader.PermanentStrings(62112) Then
                                Dim success As Boolean = True
                                ' An error is raised only when FeatureClassHasFields returns True
                                ' and also sets success to False through its ByRef argument.
                                If FieldHelper.FeatureClassHasFields(fNamComputer, success) Then
                                    If Not success Then
                                        msgs.ReplaceError(i, 2, paramDef.DisplayName & ResourceLoader.PermanentStrings(155214))
                                        Exit For
                                    End If
                                End If
                                pFldChk = FieldHelper.CreateFieldsforGeneratePointsForCentroids(CType(pFieldsEdit, IFields))
                            Else
                                msgs.ReplaceError(i, 2, paramDef.DisplayName & ResourceLoader.PermanentStrings(155366))
                                Exit For
                            End If
                            If Not pFldChk Is Nothing Then
                                pFieldsEdit = pFldChk
                            End If
                            Dim pFnew As IFieldEdit
                            ' FindField returns -1 when the name is absent, so the Integer field
                            ' is added only when the chosen field set lacks it.
                            nextNames = pFieldsEdit.FindField(ResourceLoader.PermanentStrings(64580))
                            If nextNames = -1 Then
                                pFnew = New FieldClass()
                                pFnew.Name = ResourceLoader.PermanentStrings(64580)
                                pFnew.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pFnew)
                            End If
                            ' Clones the output parameter's current value, copies the input's
                            ' shape type onto it, attaches the new fields, and packs it back into
                            ' paramValue so the host sees the derived schema.
                            pFCelement = pValue
                            Dim clonedElement As IGPValue
                            clonedElement = pFCelement.Clone
                            pDEFC = clonedElement
                            pDEFC.ShapeType = pSourceDEFC.ShapeType
                            outputDeTable = pDEFC
                            outputDeTable.Fields = pFieldsEdit
                            clonedElement = outputDeTable

                            'asign the new value to the second parameter
                            pGPUtilities.PackGPValue(clonedElement, paramValue)

                        End If
                    ElseIf i = 2 Then

                        ' The text is implicitly converted to a number: "-0.5" is rejected and "0"
                        ' passes, while non-numeric text raises and is reported by the Catch
                        ' below.
                        If pValue.GetAsText < 0 Then
                            msgs.ReplaceError(i, 2, paramDef.DisplayName & ResourceLoader.PermanentStrings(153445))
                        End If

                    End If

                End If

            Next i
            Return msgs
        Catch Ex As Exception
            '^ Return any unexpected error to the user
            msgs.AddError(2, ResourceLoader.PermanentStrings(153516) & Err.Description & ResourceLoader.PermanentStrings(153523))
            Return msgs
        End Try

    End Function
    ''' <summary>
    ''' Unpacks all four parameters before any data is touched, checks the environment and license,
    ''' then runs the generalization under a progress display.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim bProgressOpen As Boolean = False
        Try

            ' Put all the parameters into a local array
            Dim pParameters As IArray = paramvalues


            '^ Let's unpack all the values for all the Parameters first

            '^ Parameter 0
            Dim param As IGPParameter = pParameters.Element(0)
            ' Values that arrive as variables are unpacked to the value they hold before use.
            pValue = param.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If

            ' Fills inputFeatureClass through its ByRef argument.
            pGPUtilities.DecodeFeatureLayer(pValue, inputFeatureClass, Nothing)

            '^ Parameter 1
            param = pParameters.Element(1)
            pValue = param.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim outputFeaturesName As String = pValue.GetAsText
            Dim gpSettings As IGeoProcessorSettings = envMgr
            Dim pOutVal As IGPValue = Nothing
            ' An existing output is only noted here; it is deleted later, after the integrity and
            ' license checks pass.
            If pGPUtilities.Exists(pValue) Then
                ' Without the overwrite setting, an existing output stops the tool with an error.
                If gpSettings.OverwriteOutput Then
                    pOutVal = pValue
                Else
                    message.AddError(2, outputFeaturesName & ResourceLoader.PermanentStrings(153605))
                    Exit Sub
                End If
            End If

            '^ Parameter 2
            param = pParameters.Element(2)
            pValue = param.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim generalizeValue As Double
            ' Implicit string-to-Double conversion; non-numeric text raises and is reported by the
            ' outer Catch.
            generalizeValue = pValue.GetAsText

            '^ Parameter 3
            param = pParameters.Element(3)
            pValue = param.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim outputBoolean As IGPBoolean
            ' Casting to IGPBoolean assumes the value holds a Boolean even when the optional
            ' parameter was left unset.
            outputBoolean = pValue
            Dim keepCollapsed As Boolean
            keepCollapsed = outputBoolean.Value

            ' The weighted sum of three table entries must equal exactly 10; any other total makes
            ' the tool call ExitApp and return without producing output.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                Dim eVal As Boolean
                eVal = NativeMethods.ExitApp(ResourceLoader.PermanentStrings(148))
                Exit Sub
            End If
            ' A failed license check ends the tool the same way.
            If KeyTable.CheckLicense(KeyTable.GetLicenseKey()) = False Then
                NativeMethods.ExitApp(ResourceLoader.PermanentStrings(148))
                Exit Sub
            End If

            ' Deleting here, rather than when the output was found, keeps an existing output
            ' intact if the tool stops at either check above.
            If pOutVal IsNot Nothing Then
                message.AddWarning(outputFeaturesName & ResourceLoader.PermanentStrings(153542))
                pGPUtilities.Delete(pOutVal)
            End If

            Dim sMessageEnd As String = ResourceLoader.PermanentStrings(155425)
            Dim retMes As String
            retMes = Me.DisplayName

            Dim errWarn As String = ResourceLoader.PermanentStrings(155480)
            Dim incrementOnMax As Boolean = True
            DialogHelper.ShowMsg(errWarn, retMes, incrementOnMax)
            ' Set right after the display opens so the Catch knows whether the final ShowMsg call
            ' is needed.
            bProgressOpen = True
            message.Clear()

            ' ======================================================================
            ' Here the Real Tool Work is done
            Dim pfcOut As IFeatureClass
            ' The Boolean chooses between two routines; only the FeatureClassBuilder branch gets
            ' an extra resource string argument.
            If keepCollapsed Then
                pfcOut = FeatureClassBuilder.DoGeneralizePolygons(inputFeatureClass, outputFeaturesName, generalizeValue, ResourceLoader.PermanentStrings(54199))
            Else
                pfcOut = PolygonGeneralizer.DoGeneralizePolygonsGpUtilities(inputFeatureClass, outputFeaturesName, generalizeValue)

            End If

            Dim statusLine As String
            ' A Nothing result is treated as failure: an error is logged and the same final
            ' ShowMsg call that the Catch issues is made before returning.
            If pfcOut Is Nothing Then
                message.AddError(2, ResourceLoader.PermanentStrings(153836) & retMes & sMessageEnd)
                errWarn = ResourceLoader.PermanentStrings(54021)
                incrementOnMax = True
                DialogHelper.ShowMsg(errWarn, retMes, incrementOnMax)
                errWarn = ResourceLoader.PermanentStrings(54036)
                statusLine = ""
                incrementOnMax = False
                DialogHelper.ShowMsg(errWarn, statusLine, incrementOnMax)
                Exit Sub
            End If
            ' On success, a status line is shown and then the same final ShowMsg call is made.
            statusLine = ResourceLoader.PermanentStrings(54127)
            incrementOnMax = True
            DialogHelper.ShowMsg(statusLine, retMes, incrementOnMax)
            statusLine = ResourceLoader.PermanentStrings(54036)
            errWarn = ""
            incrementOnMax = False
            DialogHelper.ShowMsg(statusLine, errWarn, incrementOnMax)

        Catch Ex As Exception
            ' Any exception is reported as a tool error, and the progress display gets its final
            ' ShowMsg call only if it was already opened.
            message.AddError(2, ResourceLoader.PermanentStrings(184152) & Err.Description)
            If bProgressOpen Then DialogHelper.ShowMsg(ResourceLoader.PermanentStrings(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
