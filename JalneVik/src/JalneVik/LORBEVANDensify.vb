' Provides an ArcGIS geoprocessing tool that reads a polyline feature layer, an output feature
' class path and two non-negative numbers, and passes them to FeatureClassBuilder.Densify.
' ParameterInfo defines the four parameters in a fixed order. Validate and Execute both read
' values by that position. Validate caches the definitions and runs the standard validation. It
' then checks each value and builds the output's schema from the input's fields. Execute reads the
' same four values and handles overwriting an existing output. It runs two checks, then calls
' Densify while DialogHelper shows status.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App

Namespace JalneVik
''' <summary>
''' Holds one field that both Validate and Execute overwrite as scratch, so its content between
''' calls is just the last value either method unpacked.
''' </summary>
Public Class LORBEVANDensify
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    Implements ESRI.ArcGIS.Geoprocessing.IGPToolBackground
    ''' <summary>
    ''' Reassigned for every parameter in both methods; no method reads a value left here by an
    ''' earlier call.
    ''' </summary>
    Private gp_Value1 As IGPValue
    ''' <summary>
    ''' Validate caches ParameterInfo here. Execute reads the run's values from a local array, so a
    ''' later Validate still iterates over the definitions.
    ''' </summary>
    Private gpParamArr1 As IArray
    ''' <summary>
    ''' Created once per tool instance and used for validating, unpacking, packing, decoding,
    ''' existence checks and deleting.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass


    ''' <summary>
    ''' The getter defers to NativeMethods; the setter discards its value, so assigning this
    ''' property has no effect.
    ''' </summary>
    Property [CanRunInBackground]() As Boolean Implements _
    ESRI.ArcGIS.Geoprocessing.IGPToolBackground.CanRunInBackground
        Get
            Return NativeMethods.CanRunInBackground()
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    '
    ' IGPFunction Members
    '
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceLoader.GetString(11992)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.MakeToolFullName(12), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 1042
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' No separator is inserted between the directory path and the resource string, so any
            ' separator must come from the resource string.
            Return AppServices.ApplicationInstance.Info.DirectoryPath & ResourceLoader.GetString(127195)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceLoader.GetString(186773)

        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceLoader.GetString(2445)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As IGPParameter) As [Object] Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Return KeyTable.IsLicensed()
    End Function

    ''' <summary>
    ''' Builds a new array on every call. The order input layer, output class, first double, second
    ''' double is what Validate and Execute rely on by index. Any exception yields Nothing. In that
    ''' case Validate's Count call throws and its Catch reports an error, and the next Validate
    ''' tries again because the cache is still Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'First parameter
                'Input feature class
                Dim inputDomain As IGPFeatureClassDomain
                Dim inputFeaturesParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                inputDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Only polyline layers satisfy this domain, matching the polyline shape Validate
                ' assigns to the output.
                inputDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                inputFeaturesParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                inputFeaturesParam.Domain = inputDomain
                inputFeaturesParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                inputFeaturesParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inputFeaturesParam.DisplayName = ResourceLoader.GetString(153949)
                inputFeaturesParam.Name = ResourceLoader.GetString(153976)
                inputFeaturesParam.Enabled = True
                inputFeaturesParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(inputFeaturesParam)

                'Second parameter
                inputFeaturesParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Starts as an empty feature class element; Validate later fills its fields and
                ' shape type once the output path and input are known.
                inputFeaturesParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                inputFeaturesParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                inputFeaturesParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                inputFeaturesParam.DisplayName = ResourceLoader.GetString(154003)
                inputFeaturesParam.Name = ResourceLoader.GetString(154044)
                inputFeaturesParam.Enabled = True
                inputFeaturesParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(inputFeaturesParam)

                'Third parameter
                inputFeaturesParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Neither double has a domain, so the check against negative numbers lives only in
                ' Validate.
                inputFeaturesParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                inputFeaturesParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                inputFeaturesParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inputFeaturesParam.DisplayName = ResourceLoader.GetString(186806)
                inputFeaturesParam.Enabled = True
                inputFeaturesParam.Name = ResourceLoader.GetString(186843)
                inputFeaturesParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(inputFeaturesParam)
                ' Fourth parameter, built the same way as the third and read by Execute as
                ' maxdeviation.
                inputFeaturesParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                inputFeaturesParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                inputFeaturesParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                inputFeaturesParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inputFeaturesParam.DisplayName = ResourceLoader.GetString(186880)
                inputFeaturesParam.Enabled = True
                inputFeaturesParam.Name = ResourceLoader.GetString(186911)
                inputFeaturesParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(inputFeaturesParam)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        'Perform Thorough Validate of the input parameters
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Try
            ' Runs before each validation pass, ahead of any other NativeMethods or helper call in
            ' this method.
            NativeMethods.Initialize()

            If gpParamArr1 Is Nothing Then gpParamArr1 = ParameterInfo
            ' The loop below reads and replaces messages by the same index i as the parameters, so
            ' this message array must line up with the definitions.
            pGPMessages = m_gpUtilities.InternalValidate(gpParamArr1, paramvalues, updateValues, True, envMgr)

            Dim gp_Param0 As IGPParameter, gp_Param1 As IGPParameter
            Dim pGPMessage As IGPMessage

            ' Loops over the cached definitions but reads paramvalues at the same index, so
            ' paramvalues needs at least as many elements as the definitions.
            For i As Integer = 0 To gpParamArr1.Count - 1
                gp_Param0 = gpParamArr1.Element(i)
                gp_Param1 = paramvalues.Element(i)

                gp_Value1 = m_gpUtilities.UnpackGPValue(gp_Param1)

                pGPMessage = pGPMessages.GetMessage(i)

                ' Empty values get no checks here, so a missing required value is reported only by
                ' InternalValidate.
                If Not gp_Value1.IsEmpty Then
                    If i = 0 Then

                        If m_gpUtilities.Exists(gp_Value1) Then
                            Dim str As String = gp_Value1.GetAsText()
                            If (str.Contains(ResourceLoader.GetString(53818))) Then
                                str = PathNormalizer.StripPrefix(str)
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' The prefix is removed before the workspace lookup, so the type is found
                        ' from the plain path.
                        Dim str As String = gp_Value1.GetAsText()

                        If (str.Contains(ResourceLoader.GetString(53818))) Then
                            str = PathNormalizer.StripPrefix(str)
                        End If

                        Dim sWorkspaceType As String = FieldHelper.GetWorkspaceType(str)
                        ' When no workspace type is found, the output schema is left unchanged and
                        ' no error is added.
                        If sWorkspaceType <> String.Empty Then
                            Dim gp_Param_Input As IGPParameter, gpValue_Input As IGPValue
                            gp_Param_Input = paramvalues.Element(0)
                            gpValue_Input = m_gpUtilities.UnpackGPValue(gp_Param_Input)

                            Dim pDETable As IDETable = m_gpUtilities.DecodeDETable(gpValue_Input)
                            ' Exit For ends the whole loop, so parameters 2 and 3 keep only the
                            ' messages InternalValidate gave them.
                            If pDETable Is Nothing Then Exit For

                            Dim pDEFeatureClass As IDEFeatureClass, pFieldsEdit_Input As IFieldsEdit
                            pDEFeatureClass = pDETable
                            pFieldsEdit_Input = pDETable.Fields
                            Dim cloneIn As IClone, pOutfieldsEdit As IFieldsEdit
                            cloneIn = CType(pFieldsEdit_Input, IClone)
                            ' The cloned field collection takes the fields added below, so the
                            ' input table's own collection is left as it is.
                            pOutfieldsEdit = CType(cloneIn.Clone, IFieldsEdit)
                            Dim pFields_Out As IFields = Nothing
                            ' Picks the field conversion by workspace type. One type uses
                            ' GetPersonalGdbFields. Two others check the folder name first and
                            ' then use GetGdbFields. Any other type gets an error on the output
                            ' parameter and stops the loop.
                            If sWorkspaceType = ResourceLoader.GetString(62093) Then
                                pFields_Out = FieldHelper.GetPersonalGdbFields(CType(pOutfieldsEdit, IFields), Nothing)
                            ElseIf sWorkspaceType = ResourceLoader.GetString(66182) Or sWorkspaceType = ResourceLoader.GetString(62112) Then
                                Dim bIsInt As Boolean = True
                                ' CheckFolderName sets bIsInt by reference; the error is raised
                                ' only when it returns True and clears bIsInt.
                                If FieldHelper.CheckFolderName(str, bIsInt) Then
                                    If bIsInt = False Then
                                        pGPMessages.ReplaceError(i, 2, gp_Param0.DisplayName & ResourceLoader.GetString(155214))
                                        Exit For
                                    End If
                                End If
                                pFields_Out = FieldHelper.GetGdbFields(CType(pOutfieldsEdit, IFields))

                            Else
                                pGPMessages.ReplaceError(i, 2, gp_Param0.DisplayName & ResourceLoader.GetString(155366))
                                Exit For
                            End If

                            ' When the conversion returns Nothing, the cloned input fields are
                            ' used unchanged.
                            If Not pFields_Out Is Nothing Then pOutfieldsEdit = pFields_Out

                            ' FindField returns -1 when the field is absent, so the integer field
                            ' is added only once, however often Validate runs on the same schema.
                            Dim pOldIndex As Long = pOutfieldsEdit.FindField(ResourceLoader.GetString(64580))
                            If pOldIndex = -1 Then
                                Dim pOldV As IFieldEdit
                                pOldV = New FieldClass
                                pOldV.Name_2 = ResourceLoader.GetString(64580)
                                pOldV.Type_2 = esriFieldType.esriFieldTypeInteger
                                pOutfieldsEdit.AddField(pOldV)
                            End If
                            ' Works on a clone of the output value, sets polyline shape and the
                            ' derived fields, and packs it back so the output parameter carries
                            ' that schema.
                            cloneIn = CType(gp_Value1, IClone)
                            Dim pGPvalue_Out As IGPValue = CType(cloneIn.Clone, IGPValue)
                            Dim pDEFClass As IDEFeatureClass = pGPvalue_Out
                            pDEFClass.ShapeType_2 = esriGeometryType.esriGeometryPolyline
                            pDETable = pDEFClass
                            pDETable.Fields_2 = pOutfieldsEdit
                            pGPvalue_Out = pDETable
                            m_gpUtilities.PackGPValue(pGPvalue_Out, gp_Param1)
                        End If
                    ElseIf i = 2 Then
                        ' CDbl throws on text that is not a number, and that ends in the Catch
                        ' below. For example "-0.5" gets the error, while "0" passes.
                        If CDbl(gp_Value1.GetAsText()) < 0 Then
                            pGPMessages.ReplaceError(i, 2, gp_Param0.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    ElseIf i = 3 Then
                        If CDbl(gp_Value1.GetAsText()) < 0 Then
                            pGPMessages.ReplaceError(i, 2, gp_Param0.DisplayName & ResourceLoader.GetString(153445))
                        End If
                    End If
                End If
            Next

            Return pGPMessages
        Catch
            ' Returns every message gathered before the failure, plus one error wrapping
            ' Err.Description between two resource strings.
            pGPMessages.AddError(2, ResourceLoader.GetString(153516) & Err.Description & ResourceLoader.GetString(153523))
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Uses the run's values given in paramvalues; the local gpParamArr1 below hides the cached
    ''' definitions field.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFClass1 As IFeatureClass = Nothing
        Dim Offset1 As Double = 0
        Dim maxdeviation As Double = 0
        Dim bProgressOpen As Boolean = False
        Try
            Dim gpParamArr1 As IArray = paramvalues
            Dim gp_Param0 As IGPParameter = gpParamArr1.Element(0)
            gp_Value1 = gp_Param0.Value
            ' When a parameter holds a variable, UnpackGPValue yields the value it refers to; each
            ' of the four reads repeats this step.
            If TypeOf gp_Value1 Is IGPVariable Then gp_Value1 = m_gpUtilities.UnpackGPValue(gp_Value1)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pFClass1 by reference from the input layer value.
            m_gpUtilities.DecodeFeatureLayer(gp_Value1, pFClass1, pQueryFilter)

            Dim gp_Param1 As IGPParameter = gpParamArr1.Element(1)
            gp_Value1 = gp_Param1.Value
            If TypeOf gp_Value1 Is IGPVariable Then gp_Value1 = m_gpUtilities.UnpackGPValue(gp_Value1)
            Dim out_name As String = gp_Value1.GetAsText()
            Dim pGp As IGeoProcessorSettings = envMgr
            Dim blnExist As Boolean
            blnExist = m_gpUtilities.Exists(gp_Value1)

            Dim pOutVal As IGPValue = Nothing
            ' An existing output is kept for later deletion only when overwriting is enabled.
            ' Otherwise the run adds an error and returns before anything is changed.
            If blnExist Then
                If pGp.OverwriteOutput Then
                    pOutVal = gp_Value1
                Else
                    message.AddError(2, out_name & ResourceLoader.GetString(153605))
                    Return
                End If
            End If

            Dim gp_Param2 As IGPParameter = gpParamArr1.Element(2)
            gp_Value1 = gp_Param2.Value
            If TypeOf gp_Value1 Is IGPVariable Then gp_Value1 = m_gpUtilities.UnpackGPValue(gp_Value1)
            ' A non-numeric value throws here and is reported through the Catch block.
            Offset1 = CDbl(gp_Value1.GetAsText())
            Dim gp_Param3 As IGPParameter = gpParamArr1.Element(3)
            gp_Value1 = gp_Param3.Value
            If TypeOf gp_Value1 Is IGPVariable Then gp_Value1 = m_gpUtilities.UnpackGPValue(gp_Value1)
            maxdeviation = CDbl(gp_Value1.GetAsText())

            Dim bShown As Boolean
            ' Unless this weighted sum of three LookupTables.Offsets entries equals 10, the run
            ' shows resource message 148 and returns without adding a geoprocessing error or
            ' creating output.
            If 2 * LookupTables.Offsets(5) + LookupTables.Offsets(2) + LookupTables.Offsets(9) <> 10 Then
                bShown = NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' A key that fails ValidateKey ends the run the same way, with message 148 and no
            ' output.
            If Not KeyTable.ValidateKey(KeyTable.GetKey()) Then
                NativeMethods.ShowMessage(ResourceLoader.GetString(148))
                Return
            End If

            ' Deletion comes after both checks, so a run that stops at a check leaves the existing
            ' output in place.
            If pOutVal IsNot Nothing Then
                message.AddWarning(out_name & ResourceLoader.GetString(153542))
                m_gpUtilities.Delete(pOutVal)
            End If

            Dim SuccessStr As String = ResourceLoader.GetString(155425)
            Dim Strdllname As String = DisplayName
            Dim StrdllexecuteMessage As String = ResourceLoader.GetString(155480)
            Dim blnF As Boolean = True
            Dim OutMessage As String
            DialogHelper.SetStatus(StrdllexecuteMessage, Strdllname, blnF)
            ' Set once the status is shown, so the Catch block knows it must reset the status.
            bProgressOpen = True
            ' Passes the input class, the output path text, Offset1, maxdeviation and a resource
            ' string. A return of Nothing is treated as failure.
            Dim pFC As IFeatureClass = FeatureClassBuilder.Densify(pFClass1, out_name, Offset1, maxdeviation, ResourceLoader.GetString(54199))
            ' On success the status is updated twice. The second call passes False with an empty
            ' second text, the same final call the Catch block makes.
            If Not pFC Is Nothing Then
                OutMessage = ResourceLoader.GetString(54127)
                blnF = True
                DialogHelper.SetStatus(OutMessage, Strdllname, blnF)

                OutMessage = ResourceLoader.GetString(54036)
                StrdllexecuteMessage = ""
                blnF = False
                DialogHelper.SetStatus(OutMessage, StrdllexecuteMessage, blnF)
            Else : message.AddError(2, ResourceLoader.GetString(153836) & Strdllname & SuccessStr)
                StrdllexecuteMessage = ResourceLoader.GetString(54021)
                blnF = True
                DialogHelper.SetStatus(StrdllexecuteMessage, Strdllname, blnF)
                StrdllexecuteMessage = ResourceLoader.GetString(54036)
                OutMessage = ""
                blnF = False
                DialogHelper.SetStatus(StrdllexecuteMessage, OutMessage, blnF)

                Return
            End If

        Catch
            ' Appends Err.Description to a resource prefix, and resets the status only if it was
            ' shown before the failure.
            message.AddError(2, ResourceLoader.GetString(186942) & Err.Description)
            If bProgressOpen Then DialogHelper.SetStatus(ResourceLoader.GetString(54036), "", False)
        End Try

    End Sub

End Class
End Namespace
